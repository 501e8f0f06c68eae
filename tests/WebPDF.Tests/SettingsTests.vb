Imports System.IO

Public Class SettingsTests
    Inherits TestBase

    <Fact>
    Public Sub Changed_Controls_Set_The_Settings_And_Closing_Saves_Them()
        Dim sort_at_once As Integer = -1
        Run_UI(Sub()
                   With Forms.frmMain
                       .CommandLine_Files = {}
                       .Show()
                       .cmbSortOrder.SelectedIndex = 2
                       ' Read straight after the change, so it shows that Setting_Changed writes
                       ' the setting at once, before closing.
                       sort_at_once = Output_Sort_Flg
                       .cmbOverwrite.SelectedIndex = 2
                       .cmbPDFVersion.SelectedIndex = 4
                       .chkImageMaxSize.Checked = True
                       .nudImageMaxSize.Value = 300
                       .chkDeleteCache.Checked = False
                       .nudMaxCaptureHeight.Value = 20000
                       .Close()
                   End With
               End Sub)
        Assert.Equal(2, sort_at_once)
        ' Resetting and then loading proves the values came from the file that Close wrote.
        Setting_Syokika()
        INI_Save_Load(False)
        ' The JPEG quality was never touched, so it stays at its default of 85.
        Assert.Equal({2, 2, 4, 1, 300, 0, 20000, 85},
                     {Output_Sort_Flg, Output_Overwrite_Save_Flg, PDF_Output_Version_Flg, PDF_Image_Max_Size_Flg,
                      PDF_Image_Max_Size, Delete_Chashe_Flg, MaxCapture_Height, Convert_Jpeg_Quality})
    End Sub

    <Fact>
    Public Sub Out_Of_Range_Ini_Values_Come_Back_As_The_Defaults()
        ' Quality 500 and height 99999 are out of range, while the rate 120 is within range and
        ' must be kept.
        File.WriteAllText(Path.Combine(modINI関係.App_Path, INI_Name),
                          "[Data]" & vbCrLf & "Convert_Jpeg_Quality=500" & vbCrLf & "MaxCapture_Height=99999" & vbCrLf &
                          "Image_chop_To_A4_Rate_num=120" & vbCrLf & "Output_Pdf_Directory=" & Out_Dir & vbCrLf)
        Dim shown As New List(Of Decimal)
        Run_UI(Sub()
                   With Forms.frmMain
                       .CommandLine_Files = {}
                       .Show()
                       shown.AddRange({ .nudJpegQuality.Value, .nudMaxCaptureHeight.Value, .nudChopA4Rate.Value})
                       .Close()
                   End With
               End Sub)
        ' The two out-of-range values show their defaults, 85 and 10000, and 120 is shown as
        ' given.
        Assert.Equal({85D, 10000D, 120D}, shown)
        ' The fallback reaches the settings themselves as well as the controls.
        Assert.Equal({85, 10000}, {Convert_Jpeg_Quality, MaxCapture_Height})
    End Sub
End Class
