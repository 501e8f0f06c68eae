' Loads the image entries of a ZIP archive into the shared conversion list, then hands off to PDF
' creation; it also classifies the drive that a path is on. Convert_Zip_Image_to_PDF, which the
' thread t_Convert_ZipImage_to_PDF runs, uses the first element of Convert_Image_FilePath_List as
' the archive path. It calls Create_PDF_File_Sub only when ExtractZip_Image succeeds, and sets
' Convert_Image_to_PDF_ret to -99 otherwise. ExtractZip_Image collects entries whose extension is
' in supportedExtensions, sorts them with copy_fileObject_Sort_Sub and appends them to
' Convert_Image_List.
Imports System.IO
Imports System.IO.Compression
Module modZipImagePdf_Convert

    ''' <summary>
    ''' Created once when the module loads; a Thread object can be started only once.
    ''' </summary>
    Public t_Convert_ZipImage_to_PDF As New System.Threading.Thread(AddressOf Convert_Zip_Image_to_PDF)
    Public zip_file_FillPath As String = ""

    Public copy_fileObject As New List(Of ZipArchiveEntry)
    Public Function ExtractZip_Image(ZipFile As String) As Boolean

        Try
            ' Cleared first so that entries from an earlier archive are not mixed in.
            copy_fileObject.Clear()

            Using sourceStream As IO.Stream = File.OpenRead(ZipFile)
                ' ZipArchive オブジェクトの作成
                zip_file_FillPath = ZipFile

                Using archive As ZipArchive = New ZipArchive(sourceStream, ZipArchiveMode.Read)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        ' The extension is lowercased so that upper-case names such as ".JPG"
                        ' still match.
                        If supportedExtensions.Contains(Path.GetExtension(entry.FullName).ToLower()) Then
                            copy_fileObject.Add(entry)
                        End If

                    Next

                    ' No matching entry means failure, which also keeps the sort from seeing an
                    ' empty list.
                    If copy_fileObject.Count <= 0 Then
                        Return False
                    End If

                    ' The Byte converts to Boolean, so any nonzero sort mode triggers sorting.
                    If Output_Sort_Flg Then copy_fileObject_Sort_Sub()

                    If PDF_Image_Max_Size_Flg Then
                        PDF_Image_Max_Size_Run_Flg = True
                    End If

                    For I As Integer = 0 To copy_fileObject.Count - 1
                        ' A failed Add is ignored and loading moves on to the next entry.
                        Try
                            Convert_Image_List.Add(copy_fileObject.Item(I))

                        Catch ex As Exception

                        End Try
                        Convert_Image_to_PDF_State_str = "Loading Image..." & vbCrLf_str & copy_fileObject.Item(I).FullName

                        ' Closing the form aborts loading, resets both shared lists and reports
                        ' failure.
                        If frmPDFConvert.IsDisposed Then
                            Convert_Image_List = New ArrayList
                            Convert_Image_FilePath_List = Nothing
                            Return False
                        End If
                        ' Lets the UI process pending messages, such as showing the status text,
                        ' during the loop.
                        Application.DoEvents()

                    Next I

                End Using
            End Using

            If copy_fileObject IsNot Nothing Then
                If copy_fileObject.Count >= 1 Then
                    For I As Integer = 0 To copy_fileObject.Count - 1
                        copy_fileObject.Item(I) = Nothing

                    Next I
                End If
                copy_fileObject.Clear()
            End If
            copy_fileObject = New List(Of ZipArchiveEntry)

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "予期しないエラー2", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Return False

        End Try

    End Function

    Public Sub Convert_Zip_Image_to_PDF()
        PDF_Image_Max_Size_Run_Flg = False

        If Not ExtractZip_Image(Convert_Image_FilePath_List(0)) Then
            Convert_Image_to_PDF_ret = -99
        Else
            Create_PDF_File_Sub()
        End If

        If copy_fileObject IsNot Nothing Then
            If copy_fileObject.Count >= 1 Then
                For I As Integer = 0 To copy_fileObject.Count - 1
                    copy_fileObject.Item(I) = Nothing
                Next I
            End If
            copy_fileObject.Clear()
        End If
        copy_fileObject = New List(Of ZipArchiveEntry)
    End Sub

    Public Function Drive_info(DirName As String) As Boolean
        Try
            ' Uses the first character as the drive letter; a path that does not start with one,
            ' such as a UNC path, makes DriveInfo throw, and the Catch returns False.
            Dim drive_InfoObj As New IO.DriveInfo(DirName.Substring(0, 1))

            With drive_InfoObj
                ' True only for fixed, RAM and removable drives.
                Select Case .DriveType
                    Case IO.DriveType.CDRom ' CD-ROM ドライブ。
                        Return False
                    Case IO.DriveType.Fixed ' 取り外せない記憶装置。
                        Return True
                    Case IO.DriveType.Network ' ネットワーク ドライブ。
                        Return False
                    Case IO.DriveType.NoRootDirectory ' ルート ディレクトリがないボリューム。
                        Return False
                    Case IO.DriveType.Ram ' RAM ドライブ。 しかし、リムーバブルメディアRAMのことなのか不明です。
                        Return True
                    Case IO.DriveType.Removable ' フロッピーディスクドライブやUSBメモリなどリムーバブルメディア。
                        Return True
                    Case IO.DriveType.Unknown ' 上記のいずれの型でもない記憶装置。
                        Return False
                End Select
            End With

        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
