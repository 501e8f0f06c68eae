' Holds shared settings and helpers for turning web-page captures and images into PDF pages.
' Image_To_Pdf_Convert_For_Web takes one tall capture and has Image_chop_To_A4_Rate cut it into
' pieces of A4 proportion in Convert_Image_List. When chkBlankOut_Flg is set, single-colour pieces
' are dropped using IsUniformImageFast. It then calls Create_PDF_File_Sub, with progress reported
' through Convert_Image_to_PDF_State_str and failure through Convert_Image_to_PDF_ret.
' Capture_Cancel_Flg, set by the conversion form, is polled between pieces to stop early. Other
' helpers save JPEGs at a set quality, fetch the HTTP status of clipping_Page_URL, test URLs and
' write the browser emulation registry value.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Module modAguse
    Public aguse_Flg As Byte = 0 'aguseからの呼び出し
    Public aguse_Check_Address As String = ""
    Public clipping_Page_URL As String = ""
    Public chkPDFMake_Flg As Byte = 0
    '-------IEキャプチャー中-------
    Public Capture_Cancel_Flg As Byte = 0 'キャンセルFlg
    '　----画像設定 aguseから起動時に適用-----
    Public Image_Max_Height_Size As Integer = 6000 '自分でイメージを結合する最大高さ
    Public Defalt_Browser_Width As Integer = 1024 '標準ブラウザー幅　コンボボックス未設定時の最大幅
    Public MinCapture_SizeFlg As Byte = 0
    Public MinCapture_Width As Integer = 1024 '最小キャプチャー幅
    Public MinCapture_Height As Integer = 768 '最小キャプチャー高さ

    Public ExifOrientation_Flg As Byte = 1
    Public MaxCapture_Width As Integer = 5000 '最大幅
    Public MaxCapture_HSizeFlg As Byte = 0
    Public MaxCapture_Height As Integer = 10000 '最大高さ
    Public Image_chop_To_A4_Rate_Flg As Byte = 0
    Public Image_chop_To_A4_Rate_num As Integer = 178
    '----------------
    Public Delete_Chashe_Flg As Byte = 1 'キャッシュを消して起動するかの設定
    ''' <summary>
    ''' Used by the conversion form to bring itself to the front before it shows its result box.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    Public Declare Function timeGetTime Lib "winmm.dll" () As Integer
    ''' <summary>
    ''' Returns the numeric HTTP status of clipping_Page_URL. It returns 999 when the request cannot
    ''' even be built or cast, for example for a non-HTTP scheme.
    ''' </summary>
    Public Function GetStatusCode() As Integer
        Try
            Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(clipping_Page_URL), System.Net.HttpWebRequest)
            Dim response As System.Net.HttpWebResponse = Nothing
            Dim Status As System.Net.HttpStatusCode = System.Net.HttpStatusCode.NotFound
            'タイムアウト時間を10秒に設定
            request.Timeout = 10000

            Try
                '応答の取得
                response = CType(request.GetResponse(), System.Net.HttpWebResponse)
                Status = response.StatusCode

            Catch ex As System.Net.WebException
                'HTTPプロトコルエラーの時、例外からレスポンスを取得
                response = CType(ex.Response, System.Net.HttpWebResponse)
                If response IsNot Nothing Then
                    Status = response.StatusCode
                Else
                    Status = System.Net.HttpStatusCode.NotFound
                End If
            Finally
                ' The response is closed on every path so the connection is released, whether the
                ' status came from success or from an error reply.
                If response IsNot Nothing Then
                    response.Close()
                End If
            End Try
            Return CInt(Status)

        Catch ex As Exception
            Return 999
        End Try
    End Function
    ''' <summary>
    ''' Saves bmp as a JPEG at the quality held in Convert_Jpeg_Quality, falling back to the default
    ''' JPEG save when no encoder info is found.
    ''' </summary>
    Public Sub Temp_Jpeg_Save(ByRef bmp As Bitmap, ByVal Jpeg_FileName As String)
        'JPEE画質を設定する場合=================================

        'EncoderParameters オブジェクトに、パラメータの数を設定
        Dim Enc_EncodeParamList As New EncoderParameters(1)
        Dim enc_JpgQualitySetting As EncoderParameter

        'JPEGの品質が未定義の時最適な値を代入
        If Convert_Jpeg_Quality <= 0 OrElse Convert_Jpeg_Quality > 100 Then
            Convert_Jpeg_Quality = 85
        End If

        '保存時のJPEG品質レベルを設定する
        'EncoderParameter オブジェクトを作成します
        enc_JpgQualitySetting = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Convert_Jpeg_Quality))


        'パラメータ設定
        'Save メソッドに渡す EncoderParameters オブジェクトを設定します
        '引数には配列が入るので Param(0) と添字をつけ、0個目の引数にパラメータを追加
        'つまり、Encoderの種類は複数あるので、複数の品質レベルを入れる事が出来る
        Enc_EncodeParamList.Param(0) = enc_JpgQualitySetting

        '最初の ImageCodecInfo オブジェクトを取得する
        Dim ImgSaveParams As ImageCodecInfo = Get_Jpg_EncoderInfo()

        ' In the fallback save the quality parameter is not passed, so the encoder's default
        ' quality applies.
        If Not ImgSaveParams Is Nothing Then
            'エンコードインフォ指定ありセーブ
            bmp.Save(Jpeg_FileName, ImgSaveParams, Enc_EncodeParamList)
        Else
            '見つからなかった場合
            '通常セーブ
            bmp.Save(Jpeg_FileName, ImageFormat.Jpeg)
        End If

        'パラメータ、インフォの破棄
        Enc_EncodeParamList = Nothing
        enc_JpgQualitySetting = Nothing
        ImgSaveParams = Nothing
    End Sub
#Region "結合画像をA4の縦横比になるように切り分ける"
    ''' <summary>
    ''' Returns 0 on success. It returns 9 when the image is Nothing, when Capture_Cancel_Flg stops
    ''' the loop, or when an exception occurs.
    ''' </summary>
    Public Function Image_chop_To_A4_Rate(ByVal Moto_Image As Image) As Byte
        If Not Moto_Image Is Nothing Then
            Try
                ' Overwrites the shared maximum height with the A4 page height for this width,
                ' rounded to Integer on assignment. For example, width 1024 gives 1024 × 297 / 210
                ' = 1448.2, so 1448.
                Image_Max_Height_Size = Moto_Image.Width * 297 / 210

                If Moto_Image.Height <= Image_Max_Height_Size Then
                    ' An image that fits on one page is added as it is and not disposed, so the
                    ' list now owns it.
                    Convert_Image_List.Add(Moto_Image)
                Else
                    ' The loop runs (Height - 1) \ page + 1 times, once for each page begun. For
                    ' example, a 3000 px tall image with 1448 px pages gives 2999 \ 1448 = 2, so
                    ' pieces 0 to 2, and a 2896 px tall one gives pieces 0 and 1.
                    For i As Integer = 0 To (Moto_Image.Height - 1) \ Image_Max_Height_Size
                        '--階層からJPEG作成--
                        Convert_Image_to_PDF_State_str = "JPEG画像をPDFページに、" + Environment.NewLine _
                                + "分割中。" + i.ToString + "/" + ((Moto_Image.Height - 1) \ Image_Max_Height_Size).ToString
                        '-------------------

                        Dim Image_range As New Rectangle(0, i * Image_Max_Height_Size, Moto_Image.Width, If((i + 1) * Image_Max_Height_Size < Moto_Image.Height, (i + 1) * Image_Max_Height_Size, Moto_Image.Height))
                        ' Subtracting the start row gives the piece height: 1448 for pieces 0 and
                        ' 1, and 3000 − 2896 = 104 for the last piece in that example.
                        Dim Trim_image As New Bitmap(Image_range.Width - Image_range.X, Image_range.Height - Image_range.Y)

                        Using g As Graphics = Graphics.FromImage(Trim_image)
                            Dim cloneRect As New Rectangle(0, 0, Image_range.Width, Image_range.Height)
                            '画像（Piece)の、指定範囲をＢ.jpegに書き込み
                            g.DrawImage(Moto_Image, cloneRect, Image_range, GraphicsUnit.Pixel)
                        End Using

                        '--切り分けた画像を単色判定して保存--
                        If chkBlankOut_Flg = 0 OrElse Not IsUniformImageFast(Trim_image) Then
                            ' A copy goes into the list so that Trim_image can be disposed right
                            ' away.
                            Convert_Image_List.Add(New Bitmap(Trim_image))
                        End If
                        Trim_image.Dispose()

                        '処理キャンセル時=======
                        If Capture_Cancel_Flg Then Moto_Image.Dispose() : Return 9
                        '=======================
                        '--------------------
                    Next
                    ' After splitting, only the pieces are kept, so the source is disposed and
                    ' callers must not use it afterwards.
                    Moto_Image.Dispose()
                End If
            Catch ex As Exception
                Return 9
            End Try
            Return 0
        Else
            Return 9
        End If
    End Function

    ''' <summary>
    ''' 指定した色で埋まっているか判定。
    ''' 
    ''' </summary>
    ''' <param name="bmp">判定する画像</param>
    ''' <returns>単色で塗りつぶされている場合 True</returns>
    ''' <remarks></remarks>
    Function IsUniformImageFast(ByVal bmp As Bitmap) As Boolean
        ' Compares every pixel with the top-left pixel, allowing a difference of up to 15 in each
        ' of blue, green and red.
        Dim bmp32 As Bitmap = Nothing
        Dim shouldDispose As Boolean = False

        ' 32bppARGB 形式かどうか確認し、違う場合は変換
        If bmp.PixelFormat <> PixelFormat.Format32bppArgb Then
            ' Converting to 32bpp ARGB makes each pixel exactly 4 bytes in BGRA order, which the
            ' index arithmetic below depends on.
            bmp32 = New Bitmap(bmp.Width, bmp.Height, PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp32)
                g.DrawImage(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            End Using
            shouldDispose = True
        Else
            bmp32 = bmp
        End If

        ' ビットマップロック      
        Dim Rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As BitmapData = bmp32.LockBits(Rect, ImageLockMode.ReadOnly, bmp32.PixelFormat)

        Try
            ' ピクセルデータを取得
            Dim stride As Integer = bmpData.Stride
            Dim scan0 As IntPtr = bmpData.Scan0
            ' Stride can be larger than width × 4 because of row padding, so whole rows are copied
            ' and each row is addressed through the stride.
            Dim totalBytes As Integer = stride * bmp.Height
            Dim pixels(totalBytes - 1) As Byte
            Marshal.Copy(scan0, pixels, 0, totalBytes)

            ' 左上ピクセルの色を基準とする（BGRA順）
            Dim baseB As Integer = pixels(0)
            Dim baseG As Integer = pixels(1)
            Dim baseR As Integer = pixels(2)
            ' For example, with a base of (200, 200, 200), a pixel of (210, 190, 214) still
            ' matches, but a channel value of 216 differs by 16 and makes the result False.
            Const tolerance As Integer = 15

            For y As Integer = 0 To bmp.Height - 1
                Dim rowIndex As Integer = y * stride
                For x As Integer = 0 To bmp.Width - 1
                    ' For example, with y = 2, a stride of 4096 and x = 10, the index is 8192 + 40
                    ' = 8232.
                    Dim idx As Integer = rowIndex + (x * 4)
                    Dim b As Byte = pixels(idx)
                    Dim g As Byte = pixels(idx + 1)
                    Dim r As Byte = pixels(idx + 2)

                    ' Alpha is never compared. The first pixel outside the tolerance ends the scan
                    ' at once.
                    If Math.Abs(b - baseB) > tolerance OrElse
                   Math.Abs(g - baseG) > tolerance OrElse
                   Math.Abs(r - baseR) > tolerance Then
                        Return False
                    End If
                Next
            Next

            ' 一致
            Return True
        Finally
            ' ビットマップロック解除
            bmp32.UnlockBits(bmpData)
            ' Only the converted copy is disposed; the caller's bitmap stays usable.
            If shouldDispose Then bmp32.Dispose()
        End Try
    End Function
#End Region

#Region "Webページのキャプチャーに関して"
    ''' <summary>
    ''' Webページのスクリーンショットをpdf保存専用^0^
    ''' </summary>
    ''' <param name="Moto_Image">変換するBitmap</param>
    ''' <remarks></remarks>
    Public Sub Image_To_Pdf_Convert_For_Web(ByVal Moto_Image As Image)
        ' Nothing is reported as -99, the same code the conversion form shows as "no usable
        ' image".
        If Moto_Image Is Nothing Then
            Convert_Image_to_PDF_ret = -99
            Exit Sub
        End If
        '初期設定 PDF生成中を表示する
        Convert_Image_to_PDF_State_str = "JPEG画像をPDFに、" + Environment.NewLine _
                        + "変換準備中...."

        '標準A4縦なら画像を297/210のホウ比率にきりわける--
        Try
            ' Any nonzero chop result, including a cancel, becomes -99, and the partial output is
            ' discarded through PDF_File_Making_Abort_Sub(False). The Catch lets an exception fall
            ' through to PDF creation with whatever pieces the list already holds.
            If Image_chop_To_A4_Rate(Moto_Image) <> 0 Then
                Convert_Image_to_PDF_ret = -99
                PDF_File_Making_Abort_Sub(False)
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        '---------------------------------------------------
        Convert_Image_to_PDF_State_str = "Loading Image..."
        ' Pending window messages are handled before the PDF build begins.
        Application.DoEvents()
        Create_PDF_File_Sub()
    End Sub
#End Region

    ''' <summary>
    ''' The Uri constructor throws on a relative string, such as a bare page name without a scheme,
    ''' so the result is False. Only an absolute URI gives True.
    ''' </summary>
    Public Function URL_String_Check(ByVal URL As String) As Boolean
        Try
            Dim Root_URL_Uri As New Uri(URL)
            Return Root_URL_Uri.IsAbsoluteUri
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the registry write could not be confirmed and the user chose Retry.
    ''' Every other path returns True, except an exception, which returns admini_Flg.
    ''' </summary>
    Public Function Registry_IE_Set(ByVal admini_Flg As Boolean) As Boolean
        Try
            Dim Exe_Name As String = Application.ExecutablePath
            Exe_Name = IO.Path.GetFileName(Exe_Name)
            '動作を判定

            'IE11として動作するよう設定されているかを最初に見る
            Dim Set_OK_Flg As Integer = DirectCast(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", Exe_Name, 0), Integer)
            ' 11001 is the value the messages describe as Internet Explorer 11 mode.
            If Set_OK_Flg <> 11001 Then
                'そうでないなら、確認して設定する
                If MessageBox.Show("このソフトの動作ブラウザを、" + Environment.NewLine + "Internet Explorer11としてレジストリに登録しますか？", "登録の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = Windows.Forms.DialogResult.Yes Then
                    'IEバージョン設定
                    Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", Exe_Name, 11001)
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                    ' The value is read back after a short pause to confirm that the write took
                    ' effect.
                    Set_OK_Flg = DirectCast(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", Exe_Name, 0), Integer)
                    If Set_OK_Flg = 11001 Then
                        MessageBox.Show("Internet Explorer11として動作するように設定しました。", "設定しました", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return True

                    Else 'レジストリ設定が失敗した場合
                        ' The retry offer appears only when admini_Flg is False. Cancel, like the
                        ' admini_Flg case, falls through to the stop message and returns True.
                        If Not admini_Flg Then
                            If MessageBox.Show("レジストリの登録に失敗しました。" + Environment.NewLine + "再度試してみますか？", "設定しました", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Retry Then
                                Return False
                            End If
                        End If
                        MessageBox.Show("レジストリへの登録を中止しました。", "設定中止", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
                        Return True
                    End If
                Else
                    Return True 'メインメソッド戻り値Trueで次に進む
                End If
            Else
                'IE11設定済み
                MessageBox.Show("すでに、Internet Explorer11として動作するように設定してあります。", "登録済みです", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
                Return True 'メインメソッドTrueで次に進む
            End If
        Catch ex As Exception
            Return admini_Flg '初回は動く　それ以降は手動
        End Try
    End Function
End Module
