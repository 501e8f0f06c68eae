''' <summary>
''' Keeps the program's settings in an INI file under the user's application-data folder. Reads and
''' writes go through GetIni and PutIni, which wrap the kernel32 profile calls. INI_Save_Load moves
''' every shared setting between the file and variables held outside this module; on a missing file
''' or any error it resets them with Setting_Syokika and saves those defaults. The module also holds
''' related shared state and helpers: the output-PDF path and its overwrite rule, range-checking a
''' value against a control-like object, and a modal input dialog that passes its text through the
''' InputBox_* fields.
''' </summary>
Friend Module modINI関係
    ''' <summary>
    ''' Resolves to ApplicationData\CompanyName\ProductName; the INI file and the WebView2Data cache
    ''' folder both sit under it.
    ''' </summary>
    Public App_Path As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), System.IO.Path.Combine(Application.CompanyName, Application.ProductName))
    Public Cashe_Path As String = System.IO.Path.Combine(App_Path, "WebView2Data")

    ''' <summary>
    ''' Upper limit, in characters, on each GetIni argument and the base size of its read buffer.
    ''' </summary>
    Private max_ini_length As Integer = 5120
    Public ReadOnly INI_Name As String = Application.ProductName & ".ini"
    Public Output_Overwrite_Save_Flg As Byte
    ''' <summary>
    ''' Extensions are lowercase and include the leading dot.
    ''' </summary>
    Public supportedExtensions As New List(Of String) From {
                ".jpg", ".jpeg", ".png", ".gif", ".bmp", ".tif", ".webp"
            }
    Public ReadOnly vbCrLf_str As String = vbCrLf
    Public InputBox_Str As String = ""
    Public InputBox_text As String = ""
    Public InputBox_title As String = ""
    Public InputBox_default_str As String = ""

    Public Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String) 'iniファイルへの書き込み
        ' Creates the settings folder first so the write has a place to go.
        If System.IO.Directory.Exists(App_Path) = False Then System.IO.Directory.CreateDirectory(App_Path)
        NativeMethods.WritePrivateProfileString(ApName, KeyName, Param, Filename)
    End Sub

    ''' <summary>
    ''' Returns Defaults when the file's folder is missing, when any argument is longer than
    ''' max_ini_length, on any exception, or when nothing precedes the first null character.
    ''' </summary>
    Public Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String 'iniファイルの読み込み
        Dim Ret As String, Tmp_buf As String
        Dim N As Integer
        Try
            If System.IO.Directory.Exists(modINI関係.App_Path) = False Then System.IO.Directory.CreateDirectory(modINI関係.App_Path)
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(Filename)) OrElse
                                                                ApName.Length > max_ini_length OrElse KeyName.Length > max_ini_length OrElse Defaults.Length > max_ini_length OrElse Filename.Length > max_ini_length Then
                Return Defaults
            Else
                Dim r As New Random()
                ' The buffer is max_ini_length spaces plus 0 to 49 more, and its whole length is
                ' passed as nSize.
                Tmp_buf = New String(" "c, modINI関係.max_ini_length + r.Next(50))
                r = Nothing
                N = NativeMethods.GetPrivateProfileString(ApName, KeyName, Defaults, Tmp_buf, Tmp_buf.Length, Filename)
                ' The API null-terminates the value, so the text before the first null is the
                ' result. An empty stored value puts the null at position 0, which fails the > 0
                ' test and returns Defaults.
                If Tmp_buf.IndexOf(ChrW(0)) > 0 Then
                    Ret = Tmp_buf.Substring(0, Tmp_buf.IndexOf(ChrW(0)))
                    Return Ret
                End If
            End If
        Catch ex As Exception
        End Try
        Return Defaults
    End Function

    ''' <summary>
    ''' Save_Flg False loads and True saves. On load, a missing file skips the If block and falls
    ''' into Save_Load_Err, so defaults are set and written out. Any runtime error in either
    ''' direction reaches the same handler.
    ''' </summary>
    Public Sub INI_Save_Load(ByVal Save_Flg As Boolean) 'iniファイル書込・読込
        On Error GoTo Save_Load_Err
        Dim Ini_File_Path As String = System.IO.Path.Combine(App_Path, INI_Name)

        If Save_Flg = False Then
Load_Retry: '読み込み
            If System.IO.File.Exists(Ini_File_Path) Then
                Convert_Jpeg_Quality = GetIni("Data", "Convert_Jpeg_Quality", (85).ToString, Ini_File_Path)
                Output_Sort_Flg = GetIni("Data", "Output_Sort_Flg", (0).ToString, Ini_File_Path)
                chkPDFMake_Flg = GetIni("Data", "chkPDFMake_Flg", (1).ToString, Ini_File_Path)
                chkPDFMake_Flg = 1
                Output_pdf_Directory = GetIni("Data", "Output_pdf_Directory", Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), Ini_File_Path)
                If Not System.IO.Directory.Exists(Output_pdf_Directory) Then Output_pdf_Directory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                ' The setting is a Byte, so a stored value that is not numeric, or lies outside 0
                ' to 255, raises an error and resets every setting through Save_Load_Err.
                Output_Overwrite_Save_Flg = GetIni("Data", "Output_Overwrite_Save_Flg", (0).ToString, Ini_File_Path)

                ' The default is 80% of the primary screen's working-area width; for a width of
                ' 1920 that gives 1536.
                Defalt_Browser_Width = GetIni("Data", "Defalt_Browser_Width", (Screen.PrimaryScreen.WorkingArea.Width * 0.8).ToString, Ini_File_Path)
                PDF_Output_Version_Flg = GetIni("Data", "PDF_Output_Version_Flg", (2).ToString, Ini_File_Path)
                PDF_Image_Max_Size = GetIni("Data", "PDF_Image_Max_Size", (480).ToString, Ini_File_Path)
                PDF_Image_Max_Size_Flg = GetIni("Data", "PDF_Image_Max_Size_Flg", (0).ToString, Ini_File_Path)
                MinCapture_SizeFlg = GetIni("Data", "MinCapture_SizeFlg", (0).ToString, Ini_File_Path)
                MinCapture_Width = GetIni("Data", "MinCapture_Width", (1024).ToString, Ini_File_Path)
                MinCapture_Height = GetIni("Data", "MinCapture_Height", (768).ToString, Ini_File_Path)
                MaxCapture_Width = GetIni("Data", "MaxCapture_Width", (4096).ToString, Ini_File_Path)      '上限値を4096まで拡張
                MaxCapture_Height = GetIni("Data", "MaxCapture_Height", (10000).ToString, Ini_File_Path)
                MaxCapture_HSizeFlg = GetIni("Data", "MaxCapture_HSizeFlg", (0).ToString, Ini_File_Path)
                ExifOrientation_Flg = GetIni("Data", "ExifOrientation_Flg", (1).ToString, Ini_File_Path)
                Image_chop_To_A4_Rate_Flg = GetIni("Data", "Image_chop_To_A4_Rate_Flg", (0).ToString, Ini_File_Path)
                Image_chop_To_A4_Rate_num = GetIni("Data", "Image_chop_To_A4_Rate_num", (178).ToString, Ini_File_Path)
                Delete_Chashe_Flg = GetIni("Data", "Delete_Chashe_Flg", (1).ToString, Ini_File_Path)
                chkBlankOut_Flg = GetIni("Data", "chkBlankOut_Flg", (1).ToString, Ini_File_Path)
                Exit Sub
            End If
        Else
Save_Retry: '保存 
            '再試行用位置 GoTo Save_Retryで飛べるように   
            PutIni("Data", "Convert_Jpeg_Quality", Convert_Jpeg_Quality.ToString, Ini_File_Path)
            PutIni("Data", "Output_Sort_Flg", Output_Sort_Flg.ToString, Ini_File_Path)
            PutIni("Data", "chkPDFMake_Flg", chkPDFMake_Flg.ToString, Ini_File_Path)
            PutIni("Data", "Output_pdf_Directory", Output_pdf_Directory, Ini_File_Path)
            PutIni("Data", "Output_Overwrite_Save_Flg", Output_Overwrite_Save_Flg.ToString, Ini_File_Path)

            PutIni("Data", "Defalt_Browser_Width", Defalt_Browser_Width.ToString, Ini_File_Path)

            PutIni("Data", "PDF_Output_Version_Flg", PDF_Output_Version_Flg.ToString, Ini_File_Path)
            PutIni("Data", "PDF_Image_Max_Size", PDF_Image_Max_Size.ToString, Ini_File_Path)
            PutIni("Data", "PDF_Image_Max_Size_Flg", PDF_Image_Max_Size_Flg.ToString, Ini_File_Path)

            PutIni("Data", "MinCapture_SizeFlg", MinCapture_SizeFlg.ToString, Ini_File_Path)
            PutIni("Data", "MinCapture_Width", MinCapture_Width.ToString, Ini_File_Path)
            PutIni("Data", "MinCapture_Height", MinCapture_Height.ToString, Ini_File_Path)
            PutIni("Data", "MaxCapture_Width", MaxCapture_Width.ToString, Ini_File_Path)
            PutIni("Data", "MaxCapture_Height", MaxCapture_Height.ToString, Ini_File_Path)
            PutIni("Data", "MaxCapture_HSizeFlg", MaxCapture_HSizeFlg.ToString, Ini_File_Path)
            PutIni("Data", "ExifOrientation_Flg", ExifOrientation_Flg.ToString, Ini_File_Path)

            PutIni("Data", "Image_chop_To_A4_Rate_Flg", Image_chop_To_A4_Rate_Flg.ToString, Ini_File_Path)
            PutIni("Data", "Image_chop_To_A4_Rate_num", Image_chop_To_A4_Rate_num.ToString, Ini_File_Path)

            PutIni("Data", "Delete_Chashe_Flg", Delete_Chashe_Flg.ToString, Ini_File_Path)
            PutIni("Data", "chkBlankOut_Flg", chkBlankOut_Flg.ToString, Ini_File_Path)
            Exit Sub
        End If

Save_Load_Err:
        '読み込み不能時は初期化して保存
        Setting_Syokika()
        ' After resetting, execution jumps into the save block, so the defaults are written over
        ' whatever was in the file.
        GoTo Save_Retry
    End Sub

    Public Sub Setting_Syokika() '初期化
        Convert_Jpeg_Quality = (85)
        Output_Sort_Flg = 0
        chkPDFMake_Flg = 1
        Output_pdf_Directory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Output_Overwrite_Save_Flg = 0

        Defalt_Browser_Width = CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.8)
        PDF_Output_Version_Flg = 2
        PDF_Image_Max_Size = 480
        PDF_Image_Max_Size_Flg = 0

        MinCapture_SizeFlg = 0
        MinCapture_Width = (1024)
        MinCapture_Height = (768)
        MaxCapture_Width = (4096)      '上限値を4096まで拡張
        MaxCapture_Height = (10000)
        MaxCapture_HSizeFlg = 0
        ExifOrientation_Flg = 1
        Image_chop_To_A4_Rate_Flg = 0
        Image_chop_To_A4_Rate_num = (178)
        Delete_Chashe_Flg = 1

        chkBlankOut_Flg = 1
    End Sub

    ''' <summary>
    ''' Reads a .url Internet shortcut as an INI file, taking the URL key of its InternetShortcut
    ''' section. The result is also stored in clipping_Page_URL and is empty when the key is absent.
    ''' </summary>
    Public Function Get_InternetShortcut_URL(ByVal InternetShortcut_FileName As String) As String

        clipping_Page_URL = GetIni("InternetShortcut", "URL", "", InternetShortcut_FileName)
        Return clipping_Page_URL
    End Function

    Public Function FilePath_Combine(ByVal FileName As String) As String
        ' If the configured folder has vanished, the shared setting itself is switched to the
        ' desktop, not just this result.
        If Not System.IO.Directory.Exists(Output_pdf_Directory) Then Output_pdf_Directory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Return System.IO.Path.Combine(Output_pdf_Directory, FileName)
    End Function

    ''' <summary>
    ''' Adjusts Output_pdf_Path only when a file already exists there. Flag 0 asks the user: Yes
    ''' keeps the path, No goes to numbering. Flag 1 and unknown values keep the path. Flag 2 always
    ''' numbers.
    ''' </summary>
    Public Sub Output_pdf_Path_Overwrite_Check()
        '上書き保存時の動作チェック
        If System.IO.File.Exists(Output_pdf_Path) Then
            Select Case Output_Overwrite_Save_Flg
                Case 0 '毎回確認
                Case 1 '必ず上書きで保存
                    Exit Sub
                Case 2 '必ず連番で保存
                    GoTo Renban_Save
                Case Else
                    Exit Sub
            End Select
            If MessageBox.Show(Output_pdf_Path & vbCrLf_str & "は、既に存在します。" & vbCrLf_str & "上書きしますか？",
                              "上書きの確認",
                              MessageBoxButtons.YesNo,
                              MessageBoxIcon.Question,
                              MessageBoxDefaultButton.Button1,
                              MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes Then
                Exit Sub
            End If
Renban_Save:
            Dim tmpcnt As Integer = 0
            ' Numbering inserts "[n]" before the extension. For C:\out\a.pdf, with a[0].pdf
            ' already present, the loop settles on C:\out\a[1].pdf.
            Dim file_nameNOEXT As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Output_pdf_Path), System.IO.Path.GetFileNameWithoutExtension(Output_pdf_Path) & "[")
            Do
                Dim tmp_file As String = file_nameNOEXT & tmpcnt.ToString & "]" & System.IO.Path.GetExtension(Output_pdf_Path)
                If System.IO.File.Exists(tmp_file) = False Then
                    Output_pdf_Path = tmp_file
                    Exit Sub
                End If
                tmpcnt += 1
                ' Lets the UI process messages while many numbered names are probed.
                System.Windows.Forms.Application.DoEvents()
            Loop While tmpcnt < Integer.MaxValue
        End If
    End Sub

    ''' <summary>
    ''' The range object is late-bound: it needs Minimum, Maximum and Value members at run time. For
    ''' example, with a range of 1 to 100, a value of 150 and a default of 85, CheckValue becomes 85
    ''' and Value is set to 85. A Nothing object leaves CheckValue unchanged. Any exception, such as
    ''' a missing member or a rejected Value, sets CheckValue to the default.
    ''' </summary>
    Public Sub Value_Overflow_Range_Check_Set(ByRef CheckValue As Integer, ByVal Renge_Object As Object, ByVal Defalt_Value As Integer)
        Try
            'ByVal ObjectVALと最大最小比較チェック
            If Renge_Object IsNot Nothing Then
                If CheckValue < Renge_Object.Minimum OrElse CheckValue > Renge_Object.Maximum Then
                    CheckValue = Defalt_Value
                End If
                Renge_Object.Value = CheckValue
            End If
        Catch ex As Exception
            CheckValue = Defalt_Value
        End Try
    End Sub

    ''' <summary>
    ''' InputBox_text.名前変更すれば他にも使える
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="title"></param>
    ''' <returns></returns>
    Public Function InputBox_Show(ByVal text As String, ByVal title As String, ByVal default_str As String) As String
        ' Cleared first, so a dialog that never sets InputBox_Str yields an empty string. The
        ' dialog reads its prompt, title and default text from these shared fields.
        InputBox_Str = ""
        InputBox_text = text
        InputBox_title = title
        InputBox_default_str = default_str
        frmInputBox.ShowDialog()
        Return InputBox_Str
    End Function

End Module
