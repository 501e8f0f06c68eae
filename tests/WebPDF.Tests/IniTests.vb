Imports System.IO

Public Class IniTests
    Inherits TestBase

    <Fact>
    Public Sub Settings_Are_Written_And_Read_Back()
        Convert_Jpeg_Quality = 55
        Output_Sort_Flg = 2
        ' A non-ASCII folder name checks that the path survives the round trip through the file.
        Output_pdf_Directory = Directory.CreateDirectory(Path.Combine(Work_Dir, "出力")).FullName
        MaxCapture_Height = 12345
        chkBlankOut_Flg = 0
        INI_Save_Load(True)
        Setting_Syokika()
        INI_Save_Load(False)
        Assert.Equal(55, Convert_Jpeg_Quality)
        Assert.Equal(2, Output_Sort_Flg)
        Assert.Equal(Path.Combine(Work_Dir, "出力"), Output_pdf_Directory)
        Assert.Equal(12345, MaxCapture_Height)
        Assert.Equal(0, chkBlankOut_Flg)
    End Sub

    <Fact>
    Public Sub Missing_Keys_And_Files_Give_The_Default_And_Keys_Match_Without_Case()
        Dim ini As String = Path.Combine(Work_Dir, "x.ini")
        Assert.Equal("none", GetIni("Data", "Key", "none", ini))
        ' The same key sits in another section, and the wanted one has a lower-case section name
        ' and spaces around key and value.
        File.WriteAllText(ini, "[other]" & vbCrLf & "Key=1" & vbCrLf & "[data]" & vbCrLf & " key = two words " & vbCrLf)
        ' Section and key match without regard to case, and the value is trimmed.
        Assert.Equal("two words", GetIni("Data", "KEY", "none", ini))
        Assert.Equal("none", GetIni("Data", "Other", "none", ini))
        ' The first call replaces the existing key; the second adds a section the file does not
        ' have.
        PutIni("Data", "Key", "3", ini)
        PutIni("New", "Key", "4", ini)
        Assert.Equal("3", GetIni("data", "key", "none", ini))
        ' Writing to one section leaves the same key in another section untouched.
        Assert.Equal("1", GetIni("other", "key", "none", ini))
        Assert.Equal("4", GetIni("new", "key", "none", ini))
    End Sub

    <Fact>
    Public Sub A_Broken_Ini_Falls_Back_To_Every_Default()
        File.WriteAllText(Path.Combine(modINI関係.App_Path, INI_Name), "[Data]" & vbCrLf & "Convert_Jpeg_Quality=abc" & vbCrLf & "Output_Sort_Flg=3" & vbCrLf)
        ' A value set beforehand must not survive a load of a bad file.
        Output_Sort_Flg = 5
        INI_Save_Load(False)
        Assert.Equal(85, Convert_Jpeg_Quality)
        Assert.Equal(0, Output_Sort_Flg)
        ' Loading a broken file also writes the defaults back into it.
        Assert.Contains("Convert_Jpeg_Quality=85", File.ReadAllText(Path.Combine(modINI関係.App_Path, INI_Name)))
    End Sub
End Class
