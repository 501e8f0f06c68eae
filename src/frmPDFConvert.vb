''' <summary>
''' Runs an image-to-PDF conversion on a background thread and reports how it ended. On load the
''' form either uses a file list a caller has already placed in Convert_Image_FilePath_List or asks
''' the user for files. It then picks the zip worker or the plain-image worker by the first file's
''' extension and starts Timer1. Timer1 shows the worker's status text until neither worker is
''' alive. It then reads Convert_Image_to_PDF_ret to offer opening the PDF or to show an error, and
''' closes the form. Closing from the timer, the cancel button or the window's close box stops any
''' worker still running and passes its partial output to PDF_File_Making_Abort_Sub.
''' </summary>
Public Class frmPDFConvert
    ''' <summary>
    ''' Set only by the cancel button. When true, a zero or negative result closes the form silently
    ''' instead of showing an error box.
    ''' </summary>
    Dim Abort_Flg As Boolean = False

    ''' <summary>
    ''' Runs after FormClosing has stopped the workers, so the form only releases its own window and
    ''' resources here.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        Me.DestroyHandle()
    End Sub

    Private Sub frmPDFConvert_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The timer is stopped first so a Tick cannot poll the threads or show a message while
        ' they are being torn down.
        If Not Timer1 Is Nothing Then
            Timer1.Enabled = False
            Timer1.Dispose()
        End If
        Timer1 = Nothing


        ' Abort only asks the worker to stop (inside an image call it stops after it), so Join waits
        ' for it before its file and images are released. An aborted worker never sets its result,
        ' so it is marked as cancelled here; otherwise a batch run would count the last result as
        ' this entry's success.
        If t_Convert_Image_to_PDF.IsAlive Then
            t_Convert_Image_to_PDF.Abort()
            t_Convert_Image_to_PDF.Join()
            Convert_Image_to_PDF_ret = -1
            PDF_File_Making_Abort_Sub(True)
        End If
        If t_Convert_ZipImage_to_PDF.IsAlive Then
            t_Convert_ZipImage_to_PDF.Abort()
            t_Convert_ZipImage_to_PDF.Join()
            Convert_Image_to_PDF_ret = -1
            PDF_File_Making_Abort_Sub(True)
        End If

        If Not Button1 Is Nothing Then
            Button1.Dispose()
        End If
        Button1 = Nothing

    End Sub

    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.Text = Application.ProductName + " " + My.Application.Info.Version.ToString
        Me.Icon = My.Resources._2012_10_30_05_convert
        Abort_Flg = False
        ' The cancel flag is shared with code that polls it, such as the page-splitting loop in
        ' modAguse. A cancel left over from an earlier run would otherwise end this one at once.
        Capture_Cancel_Flg = 0

        'なんかSaveFileDialogが挟まっているとImageから直にPDFに出力できない
        'OpenFileDialogを先に実行する事で回避する

        '画像ファイルオープン
        Try
            ' A caller that has already filled the list skips the dialog. In that case
            ' Output_pdf_Path is not set here and keeps whatever value it already had.
            If Not Convert_Image_FilePath_List Is Nothing AndAlso Convert_Image_FilePath_List.Length > 0 Then
                '何も処理しない
            Else
                Using Dlg As New OpenFileDialog
                    Dim Filters As String = String.Join(";", supportedExtensions.Select(Function(ext) "*" & ext))
                    Dlg.Filter = "画像ファイル(" & Filters & ")|" & Filters & "|Zipファイル(*.zip)|*.zip"

                    Dlg.FilterIndex = 1
                    Dlg.Title = "pdfに変換する画像orZIPファイルを選択してください"
                    Dlg.Multiselect = True
                    If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The PDF is named after the first selected file. For example, choosing
                        ' photo1.jpg and photo2.jpg gives photo1.pdf, passed through
                        ' FilePath_Combine.
                        Output_pdf_Path = FilePath_Combine(IO.Path.GetFileNameWithoutExtension(Dlg.FileNames(0)) & ".pdf")
                        Convert_Image_FilePath_List = Dlg.FileNames
                    Else
                        ' Cancelling the dialog jumps to EndOfLoad, so the form closes before any
                        ' thread or the timer has started.
                        GoTo EndOfLoad
                    End If

                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("大きなエラー：" + vbCrLf_str + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo EndOfLoad
        End Try

        ' Only the first file decides the worker, so a mixed selection of images and zips all goes
        ' to one worker.
        If IO.Path.GetExtension(Convert_Image_FilePath_List(0)).ToLower <> ".zip" Then
            t_Convert_Image_to_PDF = New Threading.Thread(AddressOf Convert_Image_to_PDF)
            ' Background threads do not keep the process alive if the application exits while a
            ' worker is still running.
            t_Convert_Image_to_PDF.IsBackground = True
            t_Convert_Image_to_PDF.Start()
        Else
            t_Convert_ZipImage_to_PDF = New Threading.Thread(AddressOf Convert_Zip_Image_to_PDF)
            t_Convert_ZipImage_to_PDF.IsBackground = True
            t_Convert_ZipImage_to_PDF.Start()

        End If
        Timer1.Enabled = True
        Exit Sub
EndOfLoad:
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' Both threads are checked because only one of them was started. The status string is
        ' written by the worker and only read here.
        If t_Convert_Image_to_PDF.IsAlive OrElse t_Convert_ZipImage_to_PDF.IsAlive Then
            Label1.Text = Convert_Image_to_PDF_State_str
        Else
            Timer1.Enabled = False
            Dim PDF_BaseImage_Resize_Info_str As String = ""
            If PDF_Image_Max_Size_Flg Then
                PDF_BaseImage_Resize_Info_str = vbCrLf_str + "◆幅を" + PDF_Image_Max_Size.ToString + "pxに統一しています。"
            End If

            If Not frmPDFConvert_NoMsg_Flg Then
                ' A positive result is the number of converted images. -99 means no usable image
                ' was given, and any other value of zero or below is shown as a failure code,
                ' including the -1 set when a worker is aborted.
                If Convert_Image_to_PDF_ret > 0 Then
                    Me.Activate()
                    ' Briefly making the form topmost, together with SetForegroundWindow, brings
                    ' it to the front so the result box is not hidden behind other windows after a
                    ' long run.
                    Me.TopMost = True
                    SetForegroundWindow(Me.Handle)
                    Me.TopMost = False

                    If MessageBox.Show(Me, Convert_Image_to_PDF_ret.ToString + "個の画像を、変換しました。" + vbCrLf_str + "出来たファイルを、開きますか？" + vbCrLf_str + Output_pdf_Path + PDF_BaseImage_Resize_Info_str, "処理完了", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' The file is checked again because it may no longer exist by the time the
                        ' user answers the box.
                        If IO.File.Exists(Output_pdf_Path) Then
                            Try
                                ' With UseShellExecute the PDF opens in whatever program Windows
                                ' has registered for its extension.
                                Dim psi As New ProcessStartInfo(Output_pdf_Path) With {
                                    .UseShellExecute = True
                                }
                                Process.Start(psi)
                            Catch ex As Exception
                                MessageBox.Show("ファイルを開けませんでした。" & vbCrLf & ex.Message, "ファイルエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End Try
                        Else
                            MessageBox.Show("開くファイルが見つかりませんでした。", "ファイル不明", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        End If
                    End If
                ElseIf Not Abort_Flg Then
                    If Convert_Image_to_PDF_ret = -99 Then
                        MessageBox.Show("処理できる画像ファイルの指定が、ありませんでした。" + vbCrLf_str + "番号：" + Convert_Image_to_PDF_ret.ToString, "画像ファイル指定がなし", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("処理に不具合があります。" + vbCrLf_str + "番号：" + Convert_Image_to_PDF_ret.ToString, "不具合があります", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
            Me.Close()

        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' The flag is set before Close, so a cancelled run shows no error message. Capture_Cancel_Flg
        ' is set after it, once FormClosing has stopped the worker and offered to delete its file,
        ' and stops a batch run of frmListUpDlg.
        Abort_Flg = True
        Me.Close()
        Capture_Cancel_Flg = 1
    End Sub

End Class
