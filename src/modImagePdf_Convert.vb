' Turns a list of image files, ZIP entries and in-memory images into a PDF with one image per
' page, written straight to disk. Convert_Image_to_PDF checks and sorts the input paths into
' Convert_Image_List, splitting tall images when the A4-ratio option is on, then calls
' Create_PDF_File_Sub. That routine streams the header, catalog and page tree through the shared
' FileStream fs, then three objects per image, then the cross-reference table and trailer. The
' byte offset of each object is collected in ary_pdf_byte_head as it is written, so objects must
' be emitted in object-number order. A run ends in PDF_Files_Dispose_Sub, which closes the file
' and resets the shared lists and flags.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Threading
Imports Webページや画像をPDFに変換するソフト.mod並べ替え関係
Imports Webページや画像をPDFに変換するソフト.modINI関係
Imports Webページや画像をPDFに変換するソフト.modWebP

Module modImagePdf_Convert
#Region "変数宣言"

    ''' <summary>
    ''' Holds the bytes not yet written to fs. It is flushed and cleared after the header, after
    ''' each page and at the end, so only one page's data is in memory at a time.
    ''' </summary>
    Public ary_pdf_file As New List(Of Byte)
    ''' <summary>
    ''' Byte offsets of objects 1, 2, 3, … in that order. Index k is the offset of object k+1, and
    ''' the xref table lists them in this order.
    ''' </summary>
    Public ary_pdf_byte_head As New List(Of Long)


    ''' <summary>
    ''' Created once when the module loads and runs Convert_Image_to_PDF. A Thread object can be
    ''' started only once.
    ''' </summary>
    Public t_Convert_Image_to_PDF As New Thread(AddressOf Convert_Image_to_PDF)
    Public fs As FileStream = Nothing

    Public Output_pdf_Path As String
    Public Output_pdf_Directory As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    Public Convert_Image_FilePath_List() As String = Nothing
    ''' <summary>
    ''' Items are path strings, Image objects or ZipArchiveEntry objects. Create_PDF_File_Sub
    ''' branches on the type of each item.
    ''' </summary>
    Public Convert_Image_List As New ArrayList

    ''' <summary>
    ''' -99 means there was nothing to convert, -1 means cancelled or a write failed, and a positive
    ''' value is the number of pages written.
    ''' </summary>
    Public Convert_Image_to_PDF_ret As Integer = 0
    Public Convert_Image_to_PDF_State_str As String = "Now Loading..."

    ''' <summary>
    ''' Used only for images that must be re-encoded. Values outside 1–100 are reset to 85 before
    ''' use.
    ''' </summary>
    Public Convert_Jpeg_Quality As Integer = 85
    ''' <summary>
    ''' The PDF minor version is this value plus 3, so 0–4 gives 1.3–1.7. Out-of-range values are
    ''' reset to 2 (PDF-1.5).
    ''' </summary>
    Public PDF_Output_Version_Flg As Byte = 2
    ''' <summary>
    ''' When resizing is active, each image is scaled to exactly this width in pixels and its height
    ''' is scaled in proportion.
    ''' </summary>
    Public PDF_Image_Max_Size As Integer = 480
    Public PDF_Image_Max_Size_Flg As Byte = 0
    ''' <summary>
    ''' Copied from PDF_Image_Max_Size_Flg at the start of each conversion so the dispose routine
    ''' can reset it without touching the user setting.
    ''' </summary>
    Public PDF_Image_Max_Size_Run_Flg As Boolean = False
    Public chkBlankOut_Flg As Byte = 1

#End Region

#Region "外部から利用する処理"

    ''' <summary>
    ''' Builds Convert_Image_List from Convert_Image_FilePath_List. A file is skipped if it is
    ''' missing, has an unsupported extension or fails to decode. The routine then writes the PDF.
    ''' </summary>
    Public Sub Convert_Image_to_PDF()

        If Convert_Image_FilePath_List.Length <= 0 Then
            Convert_Image_to_PDF_ret = -99
            Exit Sub
        End If

        Convert_Image_FilePath_List_Sort_Sub() 'イメージファイルを並べ替える

        PDF_Image_Max_Size_Run_Flg = False
        If PDF_Image_Max_Size_Flg <> 0 Then
            PDF_Image_Max_Size_Run_Flg = True
        End If

        ' Errors while loading one file are swallowed, so a bad file is simply left out of the
        ' list.
        For Each tmp_pass As String In Convert_Image_FilePath_List
            Try
                If File.Exists(tmp_pass) Then
                    If supportedExtensions.Contains(Path.GetExtension(tmp_pass).ToLower) Then

                        Try
                            ' When the ratio option is off, only the path is stored, and the image
                            ' is decoded again later during writing.
                            If Image_chop_To_A4_Rate_Flg = 0 Then
                                Convert_Image_List.Add(tmp_pass)
                            Else

                                Dim tmp_bmp As Bitmap

                                If Path.GetExtension(tmp_pass).ToLowerInvariant = ".webp" Then
                                    tmp_bmp = Webp_Convert_Decode(tmp_pass, Nothing)
                                Else
                                    tmp_bmp = Image.FromFile(tmp_pass)
                                End If

                                ' Example: with the rate at 141 and a width of 1000, the limit is
                                ' 1410. A height of 1300 stores the path, while a height of 3000
                                ' sends the bitmap to be split.
                                If tmp_bmp.Height <= ((tmp_bmp.Width * Image_chop_To_A4_Rate_num) / 100) Then
                                    Convert_Image_List.Add(tmp_pass)
                                    tmp_bmp.Dispose()
                                Else
                                    ' Image_chop_To_A4_Rate keeps tmp_bmp in the list or disposes it.
                                    Image_chop_To_A4_Rate(tmp_bmp)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try

            ' The status text is updated for every path, including those that were skipped.
            Convert_Image_to_PDF_State_str = "Loading Image..." & vbCrLf_str & Path.GetFileName(tmp_pass)
            ' A closed progress form counts as a cancel. The lists are cleared and no PDF is
            ' started.
            If frmPDFConvert.IsDisposed Then
                Convert_Image_List = New ArrayList
                Convert_Image_FilePath_List = Nothing
                Exit Sub
            End If

            Application.DoEvents()

        Next

        Create_PDF_File_Sub()


    End Sub

    ''' <summary>
    ''' Writes the PDF. Objects 1 and 2 are the catalog and the page tree. Image i (counting from 0)
    ''' gets page object 3(i+1), image XObject 3(i+1)+1 and content stream 3(i+1)+2. Every exit goes
    ''' through Exit_Sub so the file and buffers are always released.
    ''' </summary>
    Public Sub Create_PDF_File_Sub()

        Try
            If Convert_Image_List.Count <= 0 Then
                Convert_Image_to_PDF_ret = -99
                GoTo Exit_Sub
            End If
        Catch ex As Exception
            Convert_Image_to_PDF_ret = -99
            GoTo Exit_Sub
        End Try

        ' Recreated here because PDF_Files_Dispose_Sub sets both lists to Nothing.
        ary_pdf_file = New List(Of Byte)
        ary_pdf_byte_head = New List(Of Long)

        fs = Nothing
        Application.DoEvents()

        Try
            ' Runs before the path is opened with FileMode.Create, which truncates any existing
            ' file.
            Output_pdf_Path_Overwrite_Check()
            fs = New FileStream(Output_pdf_Path, FileMode.Create, FileAccess.Write)
        Catch ex As Exception
            MessageBox.Show("ファイルの作成に失敗しました。" & vbCrLf_str &
            "上書きできないファイルか、" & vbCrLf_str &
            "書き込みできない場所への、" & vbCrLf_str &
            "出力指定である可能性が考えられます。",
            "ファイル作成エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GoTo Exit_Sub
        End Try

        Dim pdf_File_name As String = Path.GetFileName(Output_pdf_Path)
        Dim ary() As Byte = Nothing

        If PDF_Output_Version_Flg < 0 OrElse PDF_Output_Version_Flg > 4 Then PDF_Output_Version_Flg = 2

        ' With the flag at 2, the header becomes "%PDF-1.5" followed by a comment line.
        ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_header_start.Replace("VER", (PDF_Output_Version_Flg + 3).ToString)))
        ' The buffer length after the header is the offset of object 1. The length after the
        ' catalog, added next, is the offset of object 2.
        ary_pdf_byte_head.Add(ary_pdf_file.Count)

        ary_pdf_file.AddRange(pdf_1st_obj)
        ary_pdf_byte_head.Add(ary_pdf_file.Count)

        ary_pdf_file.AddRange(pdf_2nd_obj_Kids) '> 3 0 R << 5 0 R, ...>>

        ' Lists every page object in /Kids. With 2 images this writes "3 0 R 6 0 R ".
        For i As Integer = 3 To Convert_Image_List.Count * 3 Step 3
            Dim tmp_str As String = pdf_indicate_obj.Replace("NO", i.ToString())
            ary = Encoding.ASCII.GetBytes(tmp_str)
            ary_pdf_file.AddRange(ary)
            ary = Nothing

            If frmPDFConvert.IsDisposed OrElse Capture_Cancel_Flg <> 0 Then
                Convert_Image_to_PDF_ret = -1
                GoTo Exit_Sub
            End If

        Next

        ary_pdf_file.AddRange(pdf_2nd_obj_Count)
        ary = Encoding.ASCII.GetBytes(Convert_Image_List.Count.ToString)
        ary_pdf_file.AddRange(ary)
        ary_pdf_file.AddRange(pdf_2nd_obj_End) '> Count

        ary = Nothing

        Try '2章書き込み
            ' The header, catalog and page tree are written before any image so that each page's
            ' start offset can be read from fs.Length.
            fs.Write(ary_pdf_file.ToArray, 0, ary_pdf_file.Count)
            fs.Flush()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Write_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Convert_Image_to_PDF_ret = -1
            GoTo Exit_Sub
        End Try
        ary_pdf_file.Clear()

        'PDFファイル用のイメージJpeg品質
        If Convert_Jpeg_Quality <= 0 OrElse Convert_Jpeg_Quality > 100 Then Convert_Jpeg_Quality = 85

        For i As Integer = 0 To Convert_Image_List.Count - 1 Step 1
            'まずはBitmapがあるか。
            Dim tmp_bmp As Image = Nothing

            ' A path string is decoded here. WebP goes through the WebP decoder, and other formats
            ' are loaded with their orientation handled.
            If TypeOf Convert_Image_List.Item(i) Is String Then
                If File.Exists(Convert_Image_List.Item(i)) Then
                    If Path.GetExtension(Convert_Image_List.Item(i)).ToLowerInvariant = ".webp" Then
                        tmp_bmp = Webp_Convert_Decode(Convert_Image_List.Item(i), Nothing)
                    Else
                        tmp_bmp = LoadImageWithOrientation(Convert_Image_List.Item(i), Nothing)
                    End If
                End If
            ElseIf TypeOf Convert_Image_List.Item(i) Is Image Then
                tmp_bmp = DirectCast(Convert_Image_List.Item(i), Image)
            ElseIf TypeOf Convert_Image_List.Item(i) Is Bitmap Then
                tmp_bmp = New Bitmap(DirectCast(Convert_Image_List.Item(i), Bitmap))
            ElseIf TypeOf Convert_Image_List.Item(i) Is ZipArchiveEntry Then

                'パスからZIPArchiveを読み込む
                Using zip_stream As Stream = File.OpenRead(zip_file_FillPath)

                    'ZipArchiveをの中からZIPArchiveEntryを読み込む
                    Using archive As New ZipArchive(zip_stream, ZipArchiveMode.Read)

                        'ZIPArchive内のZipArchiveEntryを列挙
                        For Each entry In archive.Entries

                            If entry.FullName = DirectCast(Convert_Image_List.Item(i), ZipArchiveEntry).FullName Then

                                Using entry_open_stream As Stream = entry.Open
                                    Using memoryStream As New MemoryStream
                                        entry_open_stream.CopyTo(memoryStream)
                                        memoryStream.Position = 0 ' ストリームの位置をリセット
                                        If Path.GetExtension(entry.FullName).ToLowerInvariant = ".webp" Then
                                            tmp_bmp = Webp_Convert_Decode(Nothing, memoryStream)
                                        Else
                                            tmp_bmp = LoadImageWithOrientation(Nothing, memoryStream)
                                        End If

                                    End Using
                                End Using
                            End If
                        Next entry
                    End Using
                End Using
            End If

            ' Any item that produced no image is replaced with the placeholder resource, so a page
            ' is still attempted.
            If tmp_bmp Is Nothing Then tmp_bmp = My.Resources.Cannot_Read_Image

            Try
                ' Tag 274 is the Exif orientation. Its first two bytes are read as a UInt16 and
                ' mapped to a rotation. Any failure leaves the image as it is.
                If Webページや画像をPDFに変換するソフト.modAguse.ExifOrientation_Flg = 1 Then
                    ' Exif情報を取得
                    If Enumerable.Contains(tmp_bmp.PropertyIdList, 274) Then
                        Dim orientation_rotftype = Get_Rotate_Info(BitConverter.ToUInt16(tmp_bmp.GetPropertyItem(274).Value, 0))
                        ' Exif情報がある場合は画像を回転
                        If orientation_rotftype <> (RotateFlipType.RotateNoneFlipNone) Then
                            tmp_bmp.RotateFlip(orientation_rotftype)
                        End If
                    End If
                End If
            Catch ex As Exception
                'Exifがエラーでも構わない。
            End Try

            If PDF_Image_Max_Size_Run_Flg = True Then

                Try
                    ' Integer division sets the height. For example, 1920×1080 with a size of 480
                    ' gives 480×270. Smaller images are enlarged the same way.
                    Using resizedBitmap As Bitmap = New Bitmap(PDF_Image_Max_Size, (tmp_bmp.Height * PDF_Image_Max_Size) \ tmp_bmp.Width)
                        Using g As Graphics = Graphics.FromImage(resizedBitmap)
                            ' 補間方法とその他の品質設定を最高に設定
                            g.SmoothingMode = SmoothingMode.HighQuality
                            g.PixelOffsetMode = PixelOffsetMode.HighQuality
                            g.InterpolationMode = InterpolationMode.HighQualityBicubic
                            ' 高品質のリサイズを実行
                            g.DrawImage(tmp_bmp, 0, 0, resizedBitmap.Width, resizedBitmap.Height)
                            g.Dispose()
                            tmp_bmp.Dispose()
                            ' The clone is taken before the Using block disposes resizedBitmap, so
                            ' tmp_bmp keeps a live copy.
                            tmp_bmp = DirectCast(resizedBitmap.Clone, Image)
                            resizedBitmap.Dispose()
                        End Using
                    End Using
                Catch ex As Exception
                    ' If resizing fails, the placeholder image is used for this page.
                    tmp_bmp = My.Resources.Cannot_Read_Image
                End Try

            End If

            Convert_Image_to_PDF_State_str = ""
            If PDF_Folder_List_Count_Str <> "" Then
                Convert_Image_to_PDF_State_str = PDF_Folder_List_Count_Str & modINI関係.vbCrLf_str

            End If
            Convert_Image_to_PDF_State_str &= pdf_File_name & modINI関係.vbCrLf_str & "Converting Image to PDF..." & modINI関係.vbCrLf_str & (i + 1).ToString & " / " & Convert_Image_List.Count.ToString

            'まずはpdfCreate。
            Dim tmp_byte As Byte = 0

            ' Retry loop driven by tmp_byte. On the first encode failure the image is copied into
            ' a new Bitmap and tried again. On the second failure, or if the copy fails, the
            ' placeholder is tried. A third failure leaves the loop with nothing written for this
            ' image.
            Do
                Dim img_bytes() As Byte = Nothing
                Try

                    ' JPEG sources go through ImageConverter without the quality setting and skip
                    ' the encoder-parameter path.
                    If tmp_bmp.RawFormat.Equals(ImageFormat.Jpeg) = True Then 'Jpgがそのままだと速いのだ。
                        Dim tmp_ImgCon As New ImageConverter()
                        img_bytes = DirectCast(tmp_ImgCon.ConvertTo(tmp_bmp, GetType(Byte())), Byte())
                    Else

                        Using ms_img As New MemoryStream

                            Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
                            If Convert_Jpeg_Quality <= 0 OrElse Convert_Jpeg_Quality > 100 Then Convert_Jpeg_Quality = 85
                            Dim myEncoderParameter As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Convert_Jpeg_Quality))

                            myEncoderParameters.Param(0) = myEncoderParameter

                            ' If no JPEG encoder is found, the save falls back to ImageFormat.Jpeg
                            ' with default settings.
                            Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo = Get_Jpg_EncoderInfo()

                            If myImageCodecInfo IsNot Nothing Then
                                tmp_bmp.Save(ms_img, myImageCodecInfo, myEncoderParameters)
                            Else
                                tmp_bmp.Save(ms_img, ImageFormat.Jpeg)
                            End If

                            img_bytes = ms_img.GetBuffer
                            ms_img.Close()
                            myEncoderParameters.Dispose()

                        End Using


                    End If
                Catch ex As Exception
                    If tmp_byte = 0 Then
                        tmp_byte = 1
                        Try
                            tmp_bmp = New Bitmap(tmp_bmp)
                        Catch ex2 As Exception
                            GoTo Cannot_Read_Image
                        End Try
                        Application.DoEvents()
                        Continue Do
                    ElseIf tmp_byte = 1 Then
Cannot_Read_Image:
                        'ここのJPGを差し替えよう
                        tmp_bmp = My.Resources.Cannot_Read_Image
                        tmp_byte = 2
                        Application.DoEvents()
                        Continue Do
                    End If
                    Exit Do
                End Try

                ' Example: i = 1 gives page object 6, image object 7 and content stream 8.
                Dim i_page As Integer = (i + 1) * 3
                Dim pdf_obj As String = pdf_obj_Name.Replace("CC", i_page.ToString)
                ' fs.Length is this page object's offset because the buffer is empty at this
                ' point.
                ary_pdf_byte_head.Add(fs.Length)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj)) '>> 6 0 obj


                ary_pdf_file.AddRange(pdf_3rd_obj_Start)

                ' Pixels are converted to points at 0.75 (96 to 72 per inch). An 800×600 image
                ' gives a MediaBox of 600 450. The invariant culture keeps the decimal point as
                ' '.'.
                pdf_obj = pdf_3rd_obj_MediaBoxSize.Replace("WW", CSng(tmp_bmp.Width * 0.75).ToString(Globalization.CultureInfo.InvariantCulture))
                pdf_obj = pdf_obj.Replace("HH", CSng(tmp_bmp.Height * 0.75).ToString(Globalization.CultureInfo.InvariantCulture))
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj))
                ary_pdf_file.AddRange(pdf_3rd_obj_Resources)
                pdf_obj = pdf_3rd_obj_XObject.Replace("XX", (i_page + 1).ToString)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj))
                ary_pdf_file.AddRange(pdf_3rd_obj_Contents)
                ' TrimEnd drops the trailing space, so /Contents becomes, for example, "5 0 R".
                pdf_obj = pdf_indicate_obj.TrimEnd.Replace("NO", (i_page + 2).ToString)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj))
                ary_pdf_file.AddRange(pdf_3rd_obj_End)

                'イメージpdf
                ary_pdf_byte_head.Add(fs.Length + ary_pdf_file.Count)
                pdf_obj = pdf_obj_Name.Replace("CC", (i_page + 1).ToString)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj)) '>> 7 0 obj

                ary_pdf_file.AddRange(pdf_4th_obj_Start)

                pdf_obj = pdf_4th_obj_ImageSize.Replace("AA", tmp_bmp.Width.ToString).Replace("BB", tmp_bmp.Height.ToString)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj))
                ' /DCTDecode makes the PDF read the stream as JPEG data, so img_bytes is embedded
                ' unchanged.
                ary_pdf_file.AddRange(pdf_4th_obj_Filter)
                ' The Length value is the byte count of img_bytes.
                pdf_obj = pdf_4th_obj_Length.Replace("LLLLL", img_bytes.Length.ToString)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj))
                ary_pdf_file.AddRange(img_bytes)
                img_bytes = Nothing

                ary_pdf_file.AddRange(pdf_4th_obj_End)


                'show_pdf。>> 5 0R
                ary_pdf_byte_head.Add(fs.Length + ary_pdf_file.Count)
                pdf_obj = pdf_obj_Name.Replace("CC", (i_page + 2).ToString)
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_obj))
                ' The cm matrix scales the unit-square image to the page. 800×600 pixels gives "q
                ' 600 0 0 450 0 0 cm /Im0 Do Q".
                pdf_obj = pdf_5th_obj_ShowSize.Replace("WW", CSng(tmp_bmp.Width * 0.75).ToString(Globalization.CultureInfo.InvariantCulture))
                pdf_obj = pdf_obj.Replace("HH", CSng(tmp_bmp.Height * 0.75).ToString(Globalization.CultureInfo.InvariantCulture))
                ary = Encoding.ASCII.GetBytes(pdf_obj)

                ' The stream length is the ASCII byte count of the drawing command just built.
                ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_5th_obj_Length.Replace("LLLLL", ary.Length.ToString)))
                ary_pdf_file.AddRange(ary)
                ary = Nothing
                ary_pdf_file.AddRange(pdf_5th_obj_End)

                Try '2章書き込み
                    fs.Write(ary_pdf_file.ToArray, 0, ary_pdf_file.Count)
                    fs.Flush()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Write_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Convert_Image_to_PDF_ret = -1
                    GoTo Exit_Sub
                End Try

                ' The loop exits after one page has been written successfully. It repeats only
                ' through the Continue Do retries.
                Exit Do
            Loop
            ary_pdf_file.Clear()

            tmp_bmp.Dispose()

            ' The cancel check runs after each page. The partly written file is left on disk for
            ' the abort routine to handle.
            If frmPDFConvert.IsDisposed OrElse Capture_Cancel_Flg <> 0 Then
                Convert_Image_to_PDF_ret = -1
                GoTo Exit_Sub
            End If

            Application.DoEvents()

        Next

        ' The buffer is empty here, so the file length is where "xref" starts. That value is
        ' written after startxref.
        Dim xref_Pos As Long = fs.Length

        'ここからはインデックスを保存する
        'いわゆるオブジェクトへのシークがあるのだ
        '=inedex
        ary_pdf_file.AddRange(pdf_xref_Start)
        ' The entry count includes the free object 0. With 2 images there are 8 offsets, so the
        ' section reads "0 9" and /Size is 9.
        ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_xref_objCount.Replace("MM", (ary_pdf_byte_head.Count + 1).ToString)))
        'これで個数が決定できる
        ary_pdf_file.AddRange(pdf_xref_ZERO) '> 0000000000 65535 f
        For i = 0 To ary_pdf_byte_head.Count - 1
            Dim tmp_str As String = pdf_xref_objStartPos
            ' Each offset is padded to ten digits. With " 00000 n" and CRLF, each entry is exactly
            ' 20 bytes, as the xref format requires.
            tmp_str = tmp_str.Replace("QQQQQQQQQQ", ary_pdf_byte_head.Item(i).ToString("0000000000"))
            ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(tmp_str))
        Next

        ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_trailer.Replace("MM", (ary_pdf_byte_head.Count + 1).ToString)))
        ary_pdf_file.AddRange(Encoding.ASCII.GetBytes(pdf_startxref_EOF.Replace("TTT", xref_Pos.ToString)))

        Try '2章書き込み
            fs.Write(ary_pdf_file.ToArray, 0, ary_pdf_file.Count)
            fs.Flush()
            ' Success reports the number of list items, which may include pages that were
            ' placeholders.
            Convert_Image_to_PDF_ret = Convert_Image_List.Count
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Write_Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Convert_Image_to_PDF_ret = -1
        End Try

        ary_pdf_file.Clear()

' Early exits, cancels and normal completion all arrive here.
Exit_Sub:
        'ここに終了処理が色々。
        PDF_Files_Dispose_Sub()

    End Sub

    ''' <summary>
    ''' Closes the output stream and releases the buffers. It disposes Image items held in the list
    ''' and resets the inputs, the resize flag and the folder count text so the next run starts
    ''' empty.
    ''' </summary>
    Public Sub PDF_Files_Dispose_Sub()

        If fs IsNot Nothing Then fs.Close()
        fs = Nothing

        If ary_pdf_file IsNot Nothing Then ary_pdf_file.Clear()
        ary_pdf_file = Nothing
        If ary_pdf_byte_head IsNot Nothing Then ary_pdf_byte_head.Clear()
        ary_pdf_byte_head = Nothing

        If Convert_Image_List IsNot Nothing AndAlso Convert_Image_List.Count > 0 Then

            For Each obj_dis In Convert_Image_List
                If obj_dis IsNot Nothing Then
                    If TypeOf obj_dis Is Image Then
                        DirectCast(obj_dis, Image).Dispose()
                    ElseIf TypeOf obj_dis Is Bitmap Then
                        DirectCast(obj_dis, Bitmap).Dispose()
                    End If
                End If
                obj_dis = Nothing
            Next

        End If

        Convert_Image_List = New ArrayList
        Convert_Image_FilePath_List = Nothing
        PDF_Image_Max_Size_Run_Flg = False
        PDF_Folder_List_Count_Str = ""

    End Sub

    ''' <summary>
    ''' Cleans up, then handles a partial output file. With msg_Flg False the file is kept. With
    ''' msg_Flg True the user is asked whether to delete it.
    ''' </summary>
    Public Sub PDF_File_Making_Abort_Sub(ByVal msg_Flg As Boolean)

        PDF_Files_Dispose_Sub()
        Application.DoEvents()

        If File.Exists(Output_pdf_Path) Then
            If msg_Flg = True Then
                If MessageBox.Show("処理が中止されました。" & vbCrLf_str & "処理が中止されたファイル" & vbCrLf_str & Output_pdf_Path & "を、削除しますか？",
                            "処理中止", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                Else
                    GoTo Exit_Sub
                End If
            Else
                GoTo Exit_Sub
            End If

            Try
                ' A failed delete is reported to the user, and the file is left in place.
                File.Delete(Output_pdf_Path)
            Catch ex As Exception
                MessageBox.Show(Output_pdf_Path & "は、削除できませんでした。", "削除に失敗", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GoTo Exit_Sub
            End Try
        End If

Exit_Sub:

    End Sub

    ''' <summary>
    ''' Returns the installed GDI+ JPEG encoder, matched by FormatID, or Nothing if none is
    ''' installed.
    ''' </summary>
    Public Function Get_Jpg_EncoderInfo() As ImageCodecInfo

        ' ImageCodecInfo 配列に GDI +のすべてのイメージのコーデックエンコーダーをつかむ
        For Each enc As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            If enc.FormatID = ImageFormat.Jpeg.Guid Then
                Return enc
            End If
        Next

        Return Nothing

    End Function

#End Region

#Region "専用の処理"

    ''' <summary>
    ''' Placeholders such as NO, CC, VER, WW/HH, XX, AA/BB, LLLLL, MM, QQQQQQQQQQ and TTT are
    ''' replaced with String.Replace when each object is built.
    ''' </summary>
    Private ReadOnly pdf_indicate_obj As String = "NO 0 R "
    Private ReadOnly pdf_obj_Name As String = "CC 0 obj"
    Private ReadOnly pdf_header_start As String = "%PDF-1.VER" & vbCrLf_str & "%JalteLix" & vbCrLf_str

    ''' <summary>
    ''' The catalog points /Pages at object 2, and the trailer's /Root points at this object 1.
    ''' </summary>
    Private ReadOnly pdf_1st_obj As Byte() = Encoding.ASCII.GetBytes("1 0 obj" & vbCrLf_str & "<<" & vbCrLf_str & "/Type /Catalog" & vbCrLf_str & "/Pages 2 0 R" & vbCrLf_str & ">>" & vbCrLf_str & "endobj" & vbCrLf_str)
    Private ReadOnly pdf_2nd_obj_Kids As Byte() = Encoding.ASCII.GetBytes("2 0 obj" & vbCrLf_str & "<</Type /Pages" & vbCrLf_str & "/Kids [ ")
    Private ReadOnly pdf_2nd_obj_Count As Byte() = Encoding.ASCII.GetBytes("]" & vbCrLf_str & "/Count ")
    Private ReadOnly pdf_2nd_obj_End As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & ">>" & vbCrLf_str & "endobj" & vbCrLf_str)

    Private ReadOnly pdf_3rd_obj_Start As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "<<" & vbCrLf_str & "/Type /Page" & vbCrLf_str & "/Parent 2 0 R" & vbCrLf_str & "/MediaBox  [ 0 0 ")
    Private ReadOnly pdf_3rd_obj_MediaBoxSize As String = "WW HH ]"
    Private ReadOnly pdf_3rd_obj_Resources As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "/Resources << /ProcSet [ /PDF /ImageB ]" & vbCrLf_str)
    Private ReadOnly pdf_3rd_obj_XObject As String = "/XObject << /Im0 XX 0 R >>" & vbCrLf_str & ">>"
    Private ReadOnly pdf_3rd_obj_Contents As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "/Contents ")
    Private ReadOnly pdf_3rd_obj_End As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & ">>" & vbCrLf_str & "endobj" & vbCrLf_str)

    ''' <summary>
    ''' Ends with "/" so the following "Width AA /Height BB" text forms "/Width …".
    ''' </summary>
    Private ReadOnly pdf_4th_obj_Start As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "<<" & vbCrLf_str & "/Type /XObject" & vbCrLf_str & "/Subtype /Image" & vbCrLf_str & "/")
    Private ReadOnly pdf_4th_obj_ImageSize As String = "Width AA /Height BB"
    Private ReadOnly pdf_4th_obj_Filter As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "/BitsPerComponent 8" & vbCrLf_str & "/ColorSpace /DeviceRGB" & vbCrLf_str & "/Filter /DCTDecode" & vbCrLf_str)
    Private ReadOnly pdf_4th_obj_Length As String = "/Length LLLLL" & vbCrLf_str & ">>" & vbCrLf_str & "stream" & vbCrLf_str
    Private ReadOnly pdf_4th_obj_End As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "endstream" & vbCrLf_str & "endobj" & vbCrLf_str)


    ''' <summary>
    ''' Begins with CRLF because it directly follows the "CC 0 obj" text.
    ''' </summary>
    Private ReadOnly pdf_5th_obj_Length As String = vbCrLf_str & "<< /Length LLLLL >>" & vbCrLf_str & "stream" & vbCrLf_str
    Private ReadOnly pdf_5th_obj_ShowSize As String = "q WW 0 0 HH 0 0 cm /Im0 Do Q"
    Private ReadOnly pdf_5th_obj_End As Byte() = Encoding.ASCII.GetBytes(vbCrLf_str & "endstream" & vbCrLf_str & "endobj" & vbCrLf_str)


    Private ReadOnly pdf_xref_Start As Byte() = Encoding.ASCII.GetBytes("xref" & vbCrLf_str)
    Private ReadOnly pdf_xref_objCount As String = "0 MM" & vbCrLf_str
    Private ReadOnly pdf_xref_ZERO As Byte() = Encoding.ASCII.GetBytes("0000000000 65535 f" & vbCrLf_str)
    Private ReadOnly pdf_xref_objStartPos As String = "QQQQQQQQQQ 00000 n" & vbCrLf_str
    ''' <summary>
    ''' /Size uses the same count as the xref header, which is the offsets plus object 0.
    ''' </summary>
    Private ReadOnly pdf_trailer As String = "trailer" & vbCrLf_str & "<<" & vbCrLf_str & "/Size MM" & vbCrLf_str & "/Root 1 0 R" & vbCrLf_str & ">>" & vbCrLf_str
    Private ReadOnly pdf_startxref_EOF As String = "startxref" & vbCrLf_str & "TTT" & vbCrLf_str & "%%EOF" & vbCrLf_str

#End Region

End Module
