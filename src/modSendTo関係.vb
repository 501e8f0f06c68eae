''' <summary>
''' Manages a shortcut to the running executable in the user's SendTo folder and updates
''' frmMain.Button9 to offer the next action. Flag 1 creates the shortcut or re-points it. Flag 2
''' deletes it. Any other value reports the current state: if the shortcut is missing, the button
''' offers creation; if it exists, its target is checked against the executable's location,
''' rewritten when it differs, and the button offers deletion. If Drive_info rejects the
''' executable's location, or shortcut creation throws, the button is disabled with a message that
''' registration is not possible.
''' </summary>
Friend Module modSendTo関係
    Dim sendto_Path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
    Private ReadOnly sendto_lnk_Name As String = System.Windows.Forms.Application.ProductName & ".lnk"

    Public Sub SendTo_Check(ByVal direct_make_delete_Flg As Byte)
        '「送る」にコピーしていない場合はコピーする
        Dim FilePath As String = System.IO.Path.Combine(sendto_Path, sendto_lnk_Name)
        With frmMain
            If Drive_info(Reflection.Assembly.GetExecutingAssembly().Location) Then
                '本体のPathが変わっていた場合には書き換え再作成
                'ユーザーの意思で作成・削除出来る
                Select Case direct_make_delete_Flg
                    Case 1 '直接ファイルをチェックして作成
                        GoTo direct_make_Shortcut
                    Case 2 '直接ファイルをチェックして削除
                        GoTo direct_make_delete
                    Case Else

                End Select

                If direct_make_delete_Flg = 2 Then GoTo direct_make_delete

                If Not System.IO.File.Exists(FilePath) Then
direct_make: '作成出来る状態
                    ' Honeydew marks the create action, MistyRose the delete action, and the
                    ' system control color the disabled state.
                    .Button9.Text = "「送る」に、このソフトのショートカットを作成する。"
                    .Button9.BackColor = System.Drawing.Color.Honeydew
                    .Button9.Enabled = True
                    Exit Sub
                End If

direct_make_Shortcut: 'ショートカットの作成・確認
                Try
                    Dim objShell As Object = CreateObject("WScript.Shell")
                    ' The WScript.Shell CreateShortcut call opens an existing .lnk or starts a new
                    ' one in memory; nothing is written to disk until Save.
                    Dim objShortcut As Object = objShell.CreateShortcut(FilePath)
                    ' The shortcut is saved only when its target differs from the executable's
                    ' location or creation was requested explicitly.
                    If objShortcut.TargetPath <> Reflection.Assembly.GetExecutingAssembly().Location OrElse direct_make_delete_Flg = 1 Then
                        '本体のPathが変わっていた・直接作成
                        objShortcut.TargetPath = Reflection.Assembly.GetExecutingAssembly().Location
                        objShortcut.Save()
                    End If
                    objShortcut = Nothing
                    .Button9.Text = "「送る」から、このソフトのショートカットを削除する。"
                    .Button9.BackColor = System.Drawing.Color.MistyRose
                    .Button9.Enabled = True
                Catch ex As Exception
                    GoTo Cant_Make
                End Try
                Exit Sub
direct_make_delete: '直接削除

                If System.IO.File.Exists(FilePath) Then
                    Try
                        System.IO.File.Delete(FilePath) '.lnkファイルの削除
                    Catch ex As Exception
                    End Try
                    ' After an explicit delete, control jumps into the missing-shortcut branch, so
                    ' the button goes back to offering creation.
                    If direct_make_delete_Flg = 2 Then GoTo direct_make
                End If

            End If
Cant_Make:
            .Button9.Text = "「送る」に登録できません。"
            .Button9.BackColor = System.Drawing.SystemColors.Control
            .Button9.Enabled = False
        End With

    End Sub
End Module
