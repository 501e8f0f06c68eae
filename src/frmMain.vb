Public Class frmMain

    ''' <summary>
    ''' The files given on the command line, which is what the Send To shortcut passes.
    ''' </summary>
    Friend CommandLine_Files As String() = My.Application.CommandLineArgs.ToArray

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Application.ProductName + " " + My.Application.Info.Version.ToString
        Me.Icon = My.Resources._2012_10_30_05_convert

        INI_Save_Load(False)

        Webp_dll_x64_flg = Environment.Is64BitProcess
        SendTo_Check(0)

        If CommandLine_Files.Length > 0 Then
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

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        frmListUpDlg.ShowDialog()
    End Sub

End Class
