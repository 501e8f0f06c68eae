' Reorders the image lists used for PDF output according to the shared Output_Sort_Flg, and maps
' numeric orientation codes to RotateFlipType values. copy_fileObject_Sort_Sub reorders the ZIP
' entries held in modZipImagePdf_Convert.copy_fileObject, while
' Convert_Image_FilePath_List_Sort_Sub reorders the paths in Convert_Image_FilePath_List. Flags 1
' and 2 sort by name ascending and descending, 3 sorts by name length and then by name within each
' length, and 4 to 6 sort by a timestamp. Sorted_String_Array_Make serves the length mode of the
' ZIP sort by ordering one length group's original indexes by name. Both sorts overwrite the
' shared list in place, so it must be filled before they run.
Imports System.IO.Compression
Module mod並べ替え関係
    Public frmPDFConvert_NoMsg_Flg As Boolean = False
    ''' <summary>
    ''' Sort mode shared by both sorts; ExtractZip_Image calls the ZIP sort only when this is
    ''' nonzero.
    ''' </summary>
    Public Output_Sort_Flg As Byte = 0

    Public PDF_Folder_List_Count_Str As String = ""
    Public Sub copy_fileObject_Sort_Sub()
        ' Parallel arrays indexed by original position. copy_fileObject_Index starts as 0, 1, 2…
        ' and each sort permutes it, so it ends up as the original indexes in their new order.
        Dim copy_fileObject_Index(modZipImagePdf_Convert.copy_fileObject.Count - 1) As Integer
        Dim copy_fileObject_Name(modZipImagePdf_Convert.copy_fileObject.Count - 1) As String
        ' Holds the length of the entry's FullName string, not of its data; mode 3 groups entries
        ' by it.
        Dim copy_fileObject_Length(modZipImagePdf_Convert.copy_fileObject.Count - 1) As Integer
        Dim copy_fileObject_LastWriteTime(modZipImagePdf_Convert.copy_fileObject.Count - 1) As Date

        For I As Integer = 0 To copy_fileObject_Length.Length - 1
            copy_fileObject_Index(I) = I
            With modZipImagePdf_Convert.copy_fileObject.Item(I)
                copy_fileObject_Name(I) = .FullName
                copy_fileObject_Length(I) = copy_fileObject_Name(I).Length
                copy_fileObject_LastWriteTime(I) = .LastWriteTime.DateTime
            End With
        Next I
        Select Case Output_Sort_Flg
            Case 3
                ' Sorts the lengths ascending and moves each original index along with its length.
                System.Array.Sort(copy_fileObject_Length, copy_fileObject_Index)

                Dim Work_ary_filename As New List(Of String)
                Dim Work_ary_index As New List(Of Integer)
                Dim Work_ary_ret As New List(Of Integer)

                ' Element 0 is read without a check, because ExtractZip_Image returns before
                ' sorting when no entry matched.
                Dim Pre_Length As Integer = copy_fileObject_Length(0)
                ' Example: "b10.jpg", "a2.jpg" and "a1.jpg" have lengths 7, 6 and 6. The two
                ' 6-character names form one group that is sorted to a1, a2, and b10 forms its own
                ' group, giving a1, a2, b10, so numbered names with a shared prefix keep numeric
                ' order.
                For I As Integer = 0 To copy_fileObject_Index.Length - 1
                    ' A change of length closes the current group; its indexes are appended in
                    ' name order and a new group starts.
                    If copy_fileObject_Length(I) <> Pre_Length Then
                        Work_ary_ret.AddRange(Sorted_String_Array_Make(Work_ary_filename, Work_ary_index))
                        Work_ary_index.Clear()
                        Work_ary_filename.Clear()
                        Pre_Length = copy_fileObject_Length(I)
                    End If
                    Work_ary_index.Add(copy_fileObject_Index(I))
                    Work_ary_filename.Add(copy_fileObject_Name(copy_fileObject_Index(I)))

                Next I
                ' The loop never flushes the last group, so it is flushed here.
                Work_ary_ret.AddRange(Sorted_String_Array_Make(Work_ary_filename, Work_ary_index))
                copy_fileObject_Index = Work_ary_ret.ToArray
                Work_ary_index.Clear()
                Work_ary_filename.Clear()
                Work_ary_ret.Clear()

                Work_ary_index = Nothing
                Work_ary_filename = Nothing
                Work_ary_ret = Nothing

            Case 4, 5, 6
                ' All three time modes sort ascending by the entry's LastWriteTime; only the file
                ' path sort uses a different timestamp for each mode.
                System.Array.Sort(copy_fileObject_LastWriteTime, copy_fileObject_Index)
            Case Else

                ' Covers 1, 2 and any other nonzero flag; the default string comparer is
                ' culture-sensitive, not ordinal.
                System.Array.Sort(copy_fileObject_Name, copy_fileObject_Index)
                If Output_Sort_Flg = 2 Then
                    Array.Reverse(copy_fileObject_Index)

                End If
        End Select

        ' Picks the entries in the new index order, then refills the shared list so later code
        ' sees that order.
        Dim work_zip_List As New List(Of ZipArchiveEntry)
        For I As Integer = 0 To copy_fileObject_Index.Length - 1
            work_zip_List.Add(modZipImagePdf_Convert.copy_fileObject.Item(copy_fileObject_Index(I)))
        Next I

        modZipImagePdf_Convert.copy_fileObject.Clear()
        For Each ZipArchiveEntryObj As ZipArchiveEntry In work_zip_List
            modZipImagePdf_Convert.copy_fileObject.Add(ZipArchiveEntryObj)
        Next
        work_zip_List.Clear()
        work_zip_List = Nothing

    End Sub

    ''' <summary>
    ''' Returns the indexes reordered by their paired names, matched by position; the two input
    ''' lists are left unchanged.
    ''' </summary>
    Public Function Sorted_String_Array_Make(ary_filename As List(Of String), ary_index As List(Of Integer)) As Integer()
        Dim tmp_ary_filename() As String = ary_filename.ToArray
        Dim tmp_ary_index() As Integer = ary_index.ToArray

        System.Array.Sort(tmp_ary_filename, tmp_ary_index)
        Sorted_String_Array_Make = tmp_ary_index

    End Function

    ''' <summary>
    ''' Sorts Convert_Image_FilePath_List in place; flag 0 or a value above 6 leaves the order
    ''' unchanged.
    ''' </summary>
    Public Sub Convert_Image_FilePath_List_Sort_Sub()

        If Convert_Image_FilePath_List.Length > 0 Then

            Dim tmp_list As New List(Of String)
            tmp_list.AddRange(Convert_Image_FilePath_List)

            Select Case Output_Sort_Flg

                Case 1, 2
                    ' ArrayList.Adapter wraps tmp_list without copying it, so Sort and Reverse
                    ' change tmp_list itself.
                    ArrayList.Adapter(tmp_list).Sort()
                    If Output_Sort_Flg = 2 Then
                        ArrayList.Adapter(tmp_list).Reverse()
                    End If
                Case 3
                    Dim ary_length() As Integer = New Integer(tmp_list.Count - 1) {}
                    Dim ary_filename() As String = New String(tmp_list.Count - 1) {}
                    For I As Integer = 0 To ary_length.Length - 1
                        ary_length(I) = tmp_list(I).Length
                        ary_filename(I) = tmp_list(I)
                    Next I
                    System.Array.Sort(ary_length, ary_filename)
                    tmp_list.Clear()

                    ' Index 0 exists because the outer check requires a non-empty list.
                    Dim length As Integer = ary_filename(0).Length
                    ' The ListBox serves only as a buffer whose Items are sorted through an
                    ' adapter, and it is disposed after the last group.
                    Dim Length_Group_ListBox As New ListBox

                    For Each str As String In ary_filename
                        ' Same grouping as the ZIP length mode: each finished length group is
                        ' sorted by name and appended.
                        If str.Length <> length Then
                            ArrayList.Adapter(Length_Group_ListBox.Items).Sort()
                            tmp_list.AddRange(Length_Group_ListBox.Items.OfType(Of String).ToArray)
                            Length_Group_ListBox.Items.Clear()
                            length = str.Length
                        End If
                        Length_Group_ListBox.Items.Add(str)

                    Next

                    ArrayList.Adapter(Length_Group_ListBox.Items).Sort()
                    tmp_list.AddRange(Length_Group_ListBox.Items.OfType(Of String).ToArray)

                    Length_Group_ListBox.Dispose()

                Case 4, 5, 6
                    Dim ary_time() As Date = New Date(tmp_list.Count - 1) {}
                    Dim ary_filename() As String = New String(tmp_list.Count - 1) {}
                    For I As Integer = 0 To ary_time.Length - 1

                        ' 4 uses creation time, 5 last write time and 6 last access time, each
                        ' read from the file on disk.
                        If Output_Sort_Flg = 4 Then
                            ary_time(I) = IO.File.GetCreationTime(tmp_list(I))

                        ElseIf Output_Sort_Flg = 5 Then
                            ary_time(I) = IO.File.GetLastWriteTime(tmp_list(I))

                        Else
                            ary_time(I) = IO.File.GetLastAccessTime(tmp_list(I))
                        End If

                        ary_filename(I) = tmp_list(I)
                    Next I
                    ' Oldest timestamp first.
                    System.Array.Sort(ary_time, ary_filename)
                    tmp_list.Clear()
                    tmp_list.AddRange(ary_filename)

            End Select

            Convert_Image_FilePath_List = tmp_list.ToArray
            tmp_list.Clear()
            tmp_list = Nothing
        End If
    End Sub

    Public Function Get_Rotate_Info(rotate_flg As Integer) As RotateFlipType

        Select Case rotate_flg
            ' RotateNoneFlipXY has the same enum value as Rotate180FlipNone, so it matches the
            ' comment.
            Case 3
                ' Rotate180FlipNone	180°回転なし。
                Return RotateFlipType.RotateNoneFlipXY

            Case 6
                ' Rotate90FlipNone	時計回りに90°回転、なし。
                Return RotateFlipType.Rotate90FlipNone

            ' Codes 8 and 9 give the same rotation.
            Case 8, 9
                ' Rotate270FlipNone	反時計回りに90°回転、なし。
                Return RotateFlipType.Rotate270FlipNone

            Case 2
                ' RotateNoneFlipX	回転なし、X軸に沿って反転。
                Return RotateFlipType.RotateNoneFlipX

            Case 4
                ' RotateNoneFlipY	回転なし、Y軸に沿って反転。
                Return RotateFlipType.RotateNoneFlipY

            Case 5
                ' Rotate90FlipX	時計回りに 90° 回転 (Rotate90FlipNone と等しい) し、X 軸に沿って反転します。
                Return RotateFlipType.Rotate90FlipX

            Case 7
                ' Rotate270FlipX	反時計回りに 90° 回転し、X 軸に沿って反転します。
                Return RotateFlipType.Rotate270FlipX
            ' Any other code, including 0 and 1, leaves the image unchanged.
            Case Else
                ' RotateNoneFlipNone	回転も反転もありません。
                Return RotateFlipType.RotateNoneFlipNone

        End Select
    End Function
End Module
