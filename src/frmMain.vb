Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms

Public Class frmMain

    ''' <summary>
    ''' The files given on the command line, which is what the Send To shortcut passes.
    ''' </summary>
    Friend CommandLine_Files As String() = My.Application.CommandLineArgs.ToArray

    ''' <summary>
    ''' True until Load has put every setting into its control, so the change events that the
    ''' controls raise meanwhile do not write half-filled values into the settings.
    ''' </summary>
    Private Setting_Load_Flg As Boolean = True

    ''' <summary>
    ''' The browser that captures web pages, made at the first capture.
    ''' </summary>
    Private WithEvents WebView21 As WebView2

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Application.ProductName + " " + My.Application.Info.Version.ToString
        Me.Icon = My.Resources._2012_10_30_05_convert

        INI_Save_Load(False)

        ' Out-of-range values from the INI file fall back to the defaults of Setting_Syokika.
        Value_Overflow_Range_Check_Set(Convert_Jpeg_Quality, nudJpegQuality, 85)
        cmbSortOrder.SelectedIndex = If(Output_Sort_Flg < cmbSortOrder.Items.Count, Output_Sort_Flg, 0)
        txtOutputFolder.Text = Output_pdf_Directory
        cmbOverwrite.SelectedIndex = If(Output_Overwrite_Save_Flg < cmbOverwrite.Items.Count, Output_Overwrite_Save_Flg, 0)
        cmbPDFVersion.SelectedIndex = If(PDF_Output_Version_Flg < cmbPDFVersion.Items.Count, PDF_Output_Version_Flg, 2)
        chkImageMaxSize.Checked = PDF_Image_Max_Size_Flg <> 0
        Value_Overflow_Range_Check_Set(PDF_Image_Max_Size, nudImageMaxSize, 480)
        chkChopA4.Checked = Image_chop_To_A4_Rate_Flg <> 0
        Value_Overflow_Range_Check_Set(Image_chop_To_A4_Rate_num, nudChopA4Rate, 178)
        chkBlankOut.Checked = chkBlankOut_Flg <> 0
        chkExifOrientation.Checked = ExifOrientation_Flg <> 0
        Value_Overflow_Range_Check_Set(Defalt_Browser_Width, nudBrowserWidth, CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.8))
        chkMinCapture.Checked = MinCapture_SizeFlg <> 0
        Value_Overflow_Range_Check_Set(MinCapture_Width, nudMinCaptureWidth, 1024)
        Value_Overflow_Range_Check_Set(MinCapture_Height, nudMinCaptureHeight, 768)
        Value_Overflow_Range_Check_Set(MaxCapture_Width, nudMaxCaptureWidth, 4096)
        chkMaxCaptureHeight.Checked = MaxCapture_HSizeFlg <> 0
        Value_Overflow_Range_Check_Set(MaxCapture_Height, nudMaxCaptureHeight, 10000)
        chkDeleteCache.Checked = Delete_Chashe_Flg <> 0
        Setting_Load_Flg = False

        Webp_dll_x64_flg = Environment.Is64BitProcess
        If Delete_Chashe_Flg = 1 Then
            Try
                IO.Directory.Delete(Cashe_Path, True)
            Catch ex As Exception
            End Try
        End If
        SendTo_Check(0)

        ' An internet shortcut goes the web way; other files are converted as images or a zip.
        If CommandLine_Files.Length > 0 AndAlso IO.Path.GetExtension(CommandLine_Files(0)).ToLower = ".url" Then
            Web_Page_To_PDF(Get_InternetShortcut_URL(CommandLine_Files(0)))
        ElseIf CommandLine_Files.Length > 0 Then
            Convert_Image_FilePath_List = CommandLine_Files
            Output_pdf_Path = FilePath_Combine(IO.Path.GetFileNameWithoutExtension(CommandLine_Files(0)) & ".pdf")
            frmPDFConvert_NoMsg_Flg = False
            frmPDFConvert.ShowDialog()
        End If
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        INI_Save_Load(True)
    End Sub

    ''' <summary>
    ''' A batch run leaves both flags set, so they are cleared before a single conversion.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        frmPDFConvert_NoMsg_Flg = False
        PDF_Folder_List_Count_Str = ""
        frmPDFConvert.ShowDialog()
    End Sub

    ''' <summary>
    ''' Any change writes every control back into its setting, so the next conversion uses it and
    ''' FormClosing saves it.
    ''' </summary>
    Private Sub Setting_Changed(sender As Object, e As EventArgs) Handles nudJpegQuality.ValueChanged, cmbSortOrder.SelectedIndexChanged,
            cmbOverwrite.SelectedIndexChanged, cmbPDFVersion.SelectedIndexChanged, chkImageMaxSize.CheckedChanged, nudImageMaxSize.ValueChanged,
            chkChopA4.CheckedChanged, nudChopA4Rate.ValueChanged, chkBlankOut.CheckedChanged, chkExifOrientation.CheckedChanged,
            nudBrowserWidth.ValueChanged, chkMinCapture.CheckedChanged, nudMinCaptureWidth.ValueChanged, nudMinCaptureHeight.ValueChanged,
            nudMaxCaptureWidth.ValueChanged, chkMaxCaptureHeight.CheckedChanged, nudMaxCaptureHeight.ValueChanged, chkDeleteCache.CheckedChanged
        If Setting_Load_Flg Then Exit Sub
        Convert_Jpeg_Quality = nudJpegQuality.Value
        Output_Sort_Flg = cmbSortOrder.SelectedIndex
        Output_Overwrite_Save_Flg = cmbOverwrite.SelectedIndex
        PDF_Output_Version_Flg = cmbPDFVersion.SelectedIndex
        PDF_Image_Max_Size_Flg = If(chkImageMaxSize.Checked, 1, 0)
        PDF_Image_Max_Size = nudImageMaxSize.Value
        Image_chop_To_A4_Rate_Flg = If(chkChopA4.Checked, 1, 0)
        Image_chop_To_A4_Rate_num = nudChopA4Rate.Value
        chkBlankOut_Flg = If(chkBlankOut.Checked, 1, 0)
        ExifOrientation_Flg = If(chkExifOrientation.Checked, 1, 0)
        Defalt_Browser_Width = nudBrowserWidth.Value
        MinCapture_SizeFlg = If(chkMinCapture.Checked, 1, 0)
        MinCapture_Width = nudMinCaptureWidth.Value
        MinCapture_Height = nudMinCaptureHeight.Value
        MaxCapture_Width = nudMaxCaptureWidth.Value
        MaxCapture_HSizeFlg = If(chkMaxCaptureHeight.Checked, 1, 0)
        MaxCapture_Height = nudMaxCaptureHeight.Value
        Delete_Chashe_Flg = If(chkDeleteCache.Checked, 1, 0)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Using Dlg As New FolderBrowserDialog
            Dlg.Description = "PDFの出力先フォルダを指定してください。"
            Dlg.SelectedPath = Output_pdf_Directory
            If Dlg.ShowDialog(Me) = DialogResult.OK Then
                Output_pdf_Directory = Dlg.SelectedPath
                txtOutputFolder.Text = Output_pdf_Directory
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Honeydew is the colour SendTo_Check gives Button9 while the shortcut is missing.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        SendTo_Check(If(Button9.BackColor = Color.Honeydew, 1, 2))
    End Sub

    ''' <summary>
    ''' Registry_IE_Set returns False only when the user asks to retry.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Do While Not Registry_IE_Set(False)
        Loop
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim URL As String = InputBox_Show("PDFにするWebページのURLを入力してください。", "Webページ→PDF", "https://")
        ' Cancel leaves the answer empty.
        If URL = "" Then Exit Sub
        Web_Page_To_PDF(URL)
    End Sub

    ''' <summary>
    ''' Checks the URL, then opens it in the browser at the capture width; NavigationCompleted
    ''' captures the page and makes the PDF.
    ''' </summary>
    Private Async Sub Web_Page_To_PDF(ByVal URL As String)
        If Not URL_String_Check(URL) Then
            MessageBox.Show("URLが正しくありません。" & vbCrLf_str & URL, "URLエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        clipping_Page_URL = URL
        Dim Status As Integer = GetStatusCode()
        If Status <> 200 Then
            MessageBox.Show("ページを取得できませんでした。" & vbCrLf_str & URL & vbCrLf_str & "番号：" & Status.ToString, "接続エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Capture_Cancel_Flg = 0
        If WebView21 Is Nothing Then
            ' Behind the other controls: the browser may be taller than the window.
            WebView21 = New WebView2
            Me.Controls.Add(WebView21)
            WebView21.SendToBack()
            Await WebView21.EnsureCoreWebView2Async(Await CoreWebView2Environment.CreateAsync(Nothing, Cashe_Path))
        End If
        Dim Browser_Width As Integer = Defalt_Browser_Width
        If MinCapture_SizeFlg <> 0 AndAlso Browser_Width < MinCapture_Width Then Browser_Width = MinCapture_Width
        If Browser_Width > MaxCapture_Width Then Browser_Width = MaxCapture_Width
        WebView21.Size = New Size(Browser_Width, MinCapture_Height)
        WebView21.CoreWebView2.Navigate(URL)
    End Sub

    Private Async Sub WebView21_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles WebView21.NavigationCompleted
        If Not e.IsSuccess Then
            MessageBox.Show("ページを読み込めませんでした。" & vbCrLf_str & clipping_Page_URL & vbCrLf_str & "番号：" & e.HttpStatusCode.ToString, "読み込みエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim Page_Height As Integer = CInt(Val(Await WebView21.ExecuteScriptAsync("document.documentElement.scrollHeight")))
        If MinCapture_SizeFlg <> 0 AndAlso Page_Height < MinCapture_Height Then Page_Height = MinCapture_Height
        If MaxCapture_HSizeFlg <> 0 AndAlso Page_Height > MaxCapture_Height Then Page_Height = MaxCapture_Height
        WebView21.Height = Page_Height

        ' A bitmap needs its stream for as long as it is used, so the PDF is made inside Using.
        Using Page_Stream As New IO.MemoryStream
            Await WebView21.CoreWebView2.CapturePreviewAsync(CoreWebView2CapturePreviewImageFormat.Png, Page_Stream)
            Output_pdf_Path = FilePath_Combine(New Uri(clipping_Page_URL).Host & ".pdf")
            Image_To_Pdf_Convert_For_Web(New Bitmap(Page_Stream))
        End Using

        ' The same result message as frmPDFConvert gives.
        If Convert_Image_to_PDF_ret > 0 Then
            If MessageBox.Show(Me, Convert_Image_to_PDF_ret.ToString + "個の画像を、変換しました。" + vbCrLf_str + "出来たファイルを、開きますか？" + vbCrLf_str + Output_pdf_Path, "処理完了", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Try
                    Process.Start(New ProcessStartInfo(Output_pdf_Path) With {.UseShellExecute = True})
                Catch ex As Exception
                    MessageBox.Show("ファイルを開けませんでした。" & vbCrLf & ex.Message, "ファイルエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
        Else
            MessageBox.Show("処理に不具合があります。" + vbCrLf_str + "番号：" + Convert_Image_to_PDF_ret.ToString, "不具合があります", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        frmListUpDlg.ShowDialog()
    End Sub

End Class
