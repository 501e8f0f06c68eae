' Lets the user build an ordered list of folders and zip files, keep it in a text file between
' sessions, and pass its entries one by one to frmPDFConvert. Entries come from the zip and folder
' pickers, from drag and drop, and from the saved file read at load, and each change ends with
' List_Label refreshing the count labels. Drag and drop is split in two: the DragDrop handler
' stores the dropped paths and starts a one-shot timer, and the tick handler filters and adds
' them, sharing D_D_GetString, File_Folder_Files_Ary and the stop flag. Button3_Click writes the
' list before Start_process_Sub runs, and the run puts back only the entries that did not report
' success.
Partial Public Class frmListUpDlg

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '閉じたときにオブジェクトも破棄する
        Me.DestroyHandle()
        Me.Dispose()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing


        ' The timer is stopped before it is disposed so no further tick reaches
        ' Do_D_D_Timer_Tick_Sub after ListBox1 and Button1 are disposed below.
        If D_D_Timer IsNot Nothing Then
            D_D_Timer.Enabled = False
            D_D_Timer.Dispose()
            D_D_Timer = Nothing
        End If

        If ToolTip1 IsNot Nothing Then
            ToolTip1.Dispose()
        End If
        ToolTip1 = Nothing

        ListBox1.Dispose()
        ListBox1 = Nothing

        Button1.Dispose()
        Button1 = Nothing


    End Sub

    ''' <summary>
    ''' Scratch list for one drop: the tick handler fills it and then sets it to Nothing, so
    ''' DragDrop creates a fresh one each time.
    ''' </summary>
    Private File_Folder_Files_Ary As New List(Of String)
    ''' <summary>
    ''' Set only by the stop button, reset by each new drop, and checked after each item in both
    ''' loops of the tick handler.
    ''' </summary>
    Private Folder_search_Stop_Flg As Boolean = False


    ''' <summary>
    ''' Does no file checks itself: it captures the dropped paths, locks the list and menus, shows
    ''' the stop button and starts a 10 ms timer, so the filtering and adding run in
    ''' Do_D_D_Timer_Tick_Sub after the drop event has returned.
    ''' </summary>
    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop

        Try

            If File_Folder_Files_Ary IsNot Nothing Then
                File_Folder_Files_Ary.Clear()
            End If
            File_Folder_Files_Ary = Nothing

            File_Folder_Files_Ary = New List(Of String)

            D_D_GetString = Nothing

            Folder_search_Stop_Flg = False


            ' FileDrop data arrives as a string array of full paths; if this throws, the Catch
            ' swallows it before any control is changed and no timer starts.
            D_D_GetString = CType(e.Data.GetData(DataFormats.FileDrop), String())


            Panel1.Visible = False
            ListBox1.Enabled = False
            MenuStrip1.Enabled = False
            btnFolder_search_Stop_Flg.Visible = True
            ' Paired with the EndUpdate at the end of the tick handler, so the list does not
            ' repaint while dropped entries are added.
            ListBox1.BeginUpdate()

            D_D_Timer = New System.Windows.Forms.Timer
            AddHandler D_D_Timer.Tick, AddressOf Do_D_D_Timer_Tick_Sub
            D_D_Timer.Interval = 10
            D_D_Timer.Enabled = True


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Paths from the latest drop, held for the tick handler and cleared when it finishes.
    ''' </summary>
    Private D_D_GetString() As String
    Private D_D_Timer As Timer
    ''' <summary>
    ''' True only while Button6 removes items, so SelectedIndexChanged ignores the selection changes
    ''' those removals raise.
    ''' </summary>
    Private ListBox1_SuspendLayout_Flg As Boolean = False

    ''' <summary>
    ''' Runs once per drop because the timer is disposed on its first tick. The Try covers only the
    ''' scan; the UI restore after it runs even when the scan throws, for example when D_D_GetString
    ''' is Nothing.
    ''' </summary>
    Private Sub Do_D_D_Timer_Tick_Sub(sender As Object, e As EventArgs)

        Try
            D_D_Timer.Enabled = False
            D_D_Timer.Dispose()
            D_D_Timer = Nothing


            If D_D_GetString.Length > 0 Then

                ' A name ending in lowercase ".zip" is accepted on its name alone; any other entry
                ' counts only if it is a directory and not a file, so dropped image files are
                ' ignored.
                For Each A_Item_str In D_D_GetString

                    If A_Item_str.EndsWith(".zip") Then

                        File_Folder_Files_Ary.Add(A_Item_str)

                    ElseIf Not IO.File.Exists(A_Item_str) AndAlso IO.Directory.Exists(A_Item_str) Then

                        File_Folder_Files_Ary.Add(A_Item_str)

                    End If

                    If Folder_search_Stop_Flg Then
                        Exit For
                    End If

                Next


                ' Adding is skipped entirely when the stop flag was set during filtering, so a
                ' stopped drop adds nothing even if some entries had passed.
                If File_Folder_Files_Ary.Count > 0 AndAlso Not Folder_search_Stop_Flg Then

                    For Each File_str In File_Folder_Files_Ary

                        ' Paths already listed are skipped, so dropping the same folder twice
                        ' leaves one entry; the zip and folder pickers make no such check.
                        If ListBox1.Items.IndexOf(File_str) < 0 Then
                            ListBox1.Items.Add(File_str)
                        End If

                        If Folder_search_Stop_Flg Then
                            Exit For
                        End If

                    Next

                End If

                If Folder_search_Stop_Flg Then
                    MessageBox.Show(
                                        "検索が中止されました。",
                                        "検索中止",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)

                End If


                If File_Folder_Files_Ary IsNot Nothing Then
                    File_Folder_Files_Ary.Clear()
                End If
                File_Folder_Files_Ary = Nothing

            End If

            D_D_GetString = Nothing

            List_Label(True)

        Catch ex As Exception

        End Try


        ListBox1.EndUpdate()

        Panel1.Visible = True
        ListBox1.Enabled = True
        MenuStrip1.Enabled = True

        ' The stop button is hidden and re-enabled here, after the stop handler disabled it, so
        ' the next drop starts with it usable.
        Label5.Text = Label5_default_text
        btnFolder_search_Stop_Flg.Visible = False
        btnFolder_search_Stop_Flg.Enabled = True

    End Sub

    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter

        ' On Error jumps to the label inside the Else branch, so any failure while inspecting the
        ' data gives None. Copy is offered only for file lists and only while the form is enabled,
        ' which Button3_Click turns off while it writes the list.
        On Error GoTo ErrLabel

        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso Me.Enabled Then
            e.Effect = DragDropEffects.Copy
        Else
ErrLabel:
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Const Label5_default_text As String = "■この窓へ、フォルダ、または、zipファイルのD＆Dも、可能です。"

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = Application.ProductName & " リストアップ画面"

            Me.Icon = My.Resources._2012_10_30_05_convert

        Catch ex As Exception

        End Try

        Label1.Text = "複数処理対象リスト"
        Label4.Text = "●ここでのリストの並びは、PDFへと処理する順番となります。"

        Label5.Text = Label5_default_text

        Label6.Text = ""


        ＯＫToolStripMenuItem.Text = Button3.Text

        ListBox1.Items.Clear()

        'リスト読込
        If IO.File.Exists(txt_FileName) Then

            Using st As New IO.StreamReader(txt_FileName, System.Text.Encoding.UTF8)

                ' The file stores each path followed by "$$$"; swapping that for "*" allows a
                ' one-character split, and "*" cannot occur in a Windows path. Example:
                ' "C:\A$$$D:\b.zip$$$" splits into "C:\A" and "D:\b.zip".
                Dim Items_Ary As String() = st.ReadToEnd.Replace(item_stop_str, "*").Split(New Char() {"*"c})

                For Each Item_str In Items_Ary

                    ' Only entries that still exist are restored: an existing file with a .zip
                    ' extension in any letter case, or an existing directory, so moved or deleted
                    ' entries drop out silently.
                    If IO.File.Exists(Item_str) AndAlso IO.Path.GetExtension(Item_str).ToLower = ".zip" Then
                        ListBox1.Items.Add(Item_str)

                    ElseIf Not IO.File.Exists(Item_str) AndAlso IO.Directory.Exists(Item_str) Then
                        ListBox1.Items.Add(Item_str)

                    End If

                Next

                st.Close()
            End Using
        End If

        List_Label(True)


        Button2.BackColor = Color.Linen

        'スクロールバーを常に表示にする
        Try
            ' Reading Handle forces the native list box window to exist so its extended style can
            ' be changed; the two right-to-left bits are ORed into the current style rather than
            ' replacing it.
            Dim Hwnd = ListBox1.Handle
            Dim AllStyle As Integer = NativeMethods.GetWindowLong(Hwnd, NativeMethods.GWL_EXSTYLE)

            AllStyle = (AllStyle Or NativeMethods.WS_EX_RTLREADING Or NativeMethods.WS_EX_RIGHT)
            NativeMethods.SetWindowLong(Hwnd, NativeMethods.GWL_EXSTYLE, AllStyle)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Fisher–Yates shuffle in place: n walks down from Count-1 to 1 and slot n swaps with a random
    ''' slot in 0..n. Example with 3 items: slot 2 swaps with an index in 0–2, then slot 1 with an
    ''' index in 0–1. A new Random is made on each call.
    ''' </summary>
    Sub RandomOrder(ByRef arrList As List(Of String))
        Dim rnd As New Random()
        Dim n As Integer = arrList.Count
        While n > 1
            n -= 1
            Dim index As Integer = rnd.Next(n + 1)
            Dim temp As String = arrList(index)
            arrList(index) = arrList(n)
            arrList(n) = temp
        End While
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

        If ListBox1_SuspendLayout_Flg Then Exit Sub

        Try

            ' With no selection SelectedIndex is -1, so Label3 shows 0, matching List_Label.
            Label3.Text = (ListBox1.SelectedIndex + 1).ToString

            If ListBox1.SelectedIndex >= 0 Then

                Dim Now_Path As String = ListBox1.SelectedItem.ToString

                ' Label6 shows the selected path only while it still exists as a zip file or a
                ' directory, the same test Start_process_Sub uses to decide what to convert.
                If (IO.File.Exists(Now_Path) And IO.Path.GetExtension(Now_Path).ToLower = ".zip") OrElse
                   (Not IO.File.Exists(Now_Path) And IO.Directory.Exists(Now_Path)) Then
                    Label6.Text = ListBox1.SelectedItem.ToString
                Else
                    Label6.Text = ""
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Button1 is the zip picker.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Using Zip_OpenFileDialog = New OpenFileDialog

            With Zip_OpenFileDialog
                .Filter = "zipファイル|*.zip"
                .Multiselect = True
                If .ShowDialog = DialogResult.OK Then
                    Try
                        ' Picked files are appended without a duplicate check.
                        ListBox1.Items.AddRange(.FileNames)
                    Catch ex As Exception
                    End Try
                End If
            End With

        End Using

        List_Label(True)

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        Dim Answer_Str As DialogResult = MessageBox.Show("現在のリストをクリアしますか？",
                                                          "消去確認",
                                                          MessageBoxButtons.YesNo,
                                                          MessageBoxIcon.Warning,
                                                          MessageBoxDefaultButton.Button1,
                                                          MessageBoxOptions.DefaultDesktopOnly)

        If Answer_Str = Windows.Forms.DialogResult.Yes Then
            ' Only the list box is cleared; the saved file keeps the old list until Button3_Click
            ' writes it again.
            ListBox1.Items.Clear()

            List_Label(True)

        End If


    End Sub

    ''' <summary>
    ''' Shows "/ count" and the 1-based selected position, or 0 with no selection, and clears
    ''' Label6, so callers run it after any change to the items.
    ''' </summary>
    Private Sub List_Label(pic_Flg As Boolean)

        Try

            Label2.Text = "/ " & ListBox1.Items.Count


            If ListBox1.SelectedIndex < 0 Then
                Label3.Text = "0"
            Else
                Label3.Text = (ListBox1.SelectedIndex + 1).ToString
            End If

            Label6.Text = ""


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Written after every saved path and replaced by "*" when the file is read back.
    ''' </summary>
    Private Const item_stop_str As String = "$$$"
    ''' <summary>
    ''' Fixed list file under App_Path; Form1_Load reads it and Button3_Click rewrites it.
    ''' </summary>
    Private txt_FileName As String = IO.Path.Combine(App_Path, "PDFConvert_DirList.txt")

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click, キャンセルToolStripMenuItem.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Also bound to double-click. The selected strings are copied first because removing items
    ''' changes SelectedItems while it is being walked.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click, ListBox1.DoubleClick

        Dim Answer_Str As DialogResult = MessageBox.Show("選択項目を削除しますか？",
                                                          "消去確認",
                                                          MessageBoxButtons.YesNo,
                                                          MessageBoxIcon.Warning,
                                                          MessageBoxDefaultButton.Button1,
                                                          MessageBoxOptions.DefaultDesktopOnly)

        If Answer_Str = Windows.Forms.DialogResult.Yes Then

            Dim Item_List As New List(Of String)
            Item_List.AddRange(ListBox1.SelectedItems.OfType(Of String).ToArray)

            If Item_List.Count > 0 Then


                ListBox1.SuspendLayout()
                ListBox1_SuspendLayout_Flg = True
                ' Remove takes the first item equal to the string, so with duplicate paths the
                ' first copy goes even if a later one was selected.
                For iii = Item_List.Count - 1 To 0 Step -1
                    ListBox1.Items.Remove(Item_List(iii))
                Next
                ListBox1.ResumeLayout()
                ListBox1_SuspendLayout_Flg = False

                List_Label(True)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Remembers the last picked folder so the next dialog opens there; it lasts only as long as
    ''' this form instance.
    ''' </summary>
    Private Last_Input_Path As String = ""
    Private process_Doing_Flg As Boolean = False

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Using FolderBrowserDialog_F As New FolderBrowserDialog
            With FolderBrowserDialog_F
                .Description = "PDFにする画像のあるフォルダを指定してください。"

                If IO.Directory.Exists(Last_Input_Path) Then
                    .SelectedPath = Last_Input_Path
                End If

                .ShowNewFolderButton = False

                If .ShowDialog(Me) = DialogResult.OK Then

                    ListBox1.Items.Add(.SelectedPath)
                    Last_Input_Path = .SelectedPath

                End If

            End With
        End Using

        List_Label(True)

    End Sub

    ''' <summary>
    ''' Button8 moves the selection up one place and Button7 down; at the top or bottom the empty
    ''' branches leave the list as is. Example: moving index 3 up removes it, inserts it at 2 and
    ''' selects 2.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click, Button7.Click

        Dim Now_ind As Integer = ListBox1.SelectedIndex

        If Now_ind >= 0 Then

            If sender.Equals(Button8) Then

                If Now_ind = 0 Then

                Else

                    Dim Now_Item As String = ListBox1.SelectedItem.ToString

                    ListBox1.Items.RemoveAt(Now_ind)
                    ListBox1.Items.Insert(Now_ind - 1, Now_Item)
                    ListBox1.SelectedIndex = Now_ind - 1

                End If

            ElseIf sender.Equals(Button7) Then

                If Now_ind = ListBox1.Items.Count - 1 Then

                Else

                    Dim Now_Item As String = ListBox1.SelectedItem.ToString

                    ListBox1.Items.RemoveAt(Now_ind)
                    ListBox1.Items.Insert(Now_ind + 1, Now_Item)
                    ListBox1.SelectedIndex = Now_ind + 1


                End If

            End If

            List_Label(False)

        End If


    End Sub

    ''' <summary>
    ''' Shared by the OK menu item, Button3 and Button9, and called with Button9 by the save menu
    ''' item. Only Button3 asks for confirmation and goes on to Start_process_Sub; every other
    ''' sender just saves and reports the save.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles ＯＫToolStripMenuItem.Click,
                                                                          Button3.Click,
                                                                          Button9.Click
        If sender.Equals(Button3) Then

            Dim Answer_Str As DialogResult
            ' With an empty list Button3 asks first, defaulting to No; answering Yes skips the
            ' start question below, removes the saved file and runs Start_process_Sub over
            ' nothing.
            If ListBox1.Items.Count <= 0 Then
                Answer_Str = MessageBox.Show("リストが空で、処理するファイルがありません。" & Environment.NewLine & "このままリストアップ画面を閉じますか？",
                                              "リスト確認",
                                              MessageBoxButtons.YesNo,
                                              MessageBoxIcon.Warning,
                                              MessageBoxDefaultButton.Button2,
                                              MessageBoxOptions.DefaultDesktopOnly)
            Else
                Answer_Str = Windows.Forms.DialogResult.Yes
            End If

            If Answer_Str <> Windows.Forms.DialogResult.Yes Then Exit Sub
        End If


        If sender.Equals(Button3) Then
            If ListBox1.Items.Count <= 0 Then

            Else
                Dim Answer_Str As DialogResult = MessageBox.Show("リストのフォルダ、zipファイル内の画像を上から順にPDFに変換します。" & Environment.NewLine & "開始してもよろしいですか？",
                                                                   "開始の確認",
                                                                   MessageBoxButtons.YesNo,
                                                                   MessageBoxIcon.Warning)

                If Answer_Str <> Windows.Forms.DialogResult.Yes Then Exit Sub
            End If

        End If


        ' Disabling the form during the write also makes DragEnter refuse drops.
        Me.Enabled = False
        Me.Text = "リスト出力中..."
        Dim Label1_text As String = Label1.Text

        Label1.Text = "■■■リスト出力中...■■■"

        'リストの保存---------------------------------------------------------------
        Dim List_Saved_Flg As Boolean = True
        Try

            ' The old file is deleted first so an empty list leaves no file; a failed delete is
            ' ignored, and the writer below opens with append False and overwrites it anyway.
            If IO.File.Exists(txt_FileName) Then
                Try
                    IO.File.Delete(txt_FileName)
                Catch ex As Exception

                End Try
            End If


            If ListBox1.Items.Count > 0 Then

                Using sw As New IO.StreamWriter(txt_FileName, False, System.Text.Encoding.UTF8)

                    For iii = 0 To ListBox1.Items.Count - 1
                        ' Each path is followed by the separator, e.g. "C:\A$$$D:\b.zip$$$", which
                        ' Form1_Load splits back.
                        sw.Write(ListBox1.Items(iii).ToString & item_stop_str)
                        sw.Flush()
                    Next

                    sw.Close()

                End Using

            End If

        Catch ex As Exception
            ' The error is shown, but for Button3 processing still starts below; List_Saved_Flg
            ' only suppresses the saved message for the other senders.
            List_Saved_Flg = False
            MessageBox.Show("リストの保存に失敗しました。" & Environment.NewLine & ex.Message,
                            "保存失敗",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
        '------------------------------------------------------------------------

        Me.Enabled = True
        Me.Text = Application.ProductName & " リストアップ画面"
        Label1.Text = Label1_text

        If Not sender.Equals(Button3) Then
            If List_Saved_Flg Then
                MessageBox.Show("リストの内容を保存しました。",
                                "保存終了",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If
            Exit Sub
        End If

        Call Start_process_Sub()

    End Sub

    ''' <summary>
    ''' リストの並べ替え
    ''' </summary>
    Private Sub 昇順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 昇順ToolStripMenuItem.Click, 降順ToolStripMenuItem.Click, 乱順ToolStripMenuItem.Click

        ' Fewer than two items leaves nothing to reorder. The prompt names the order from the menu
        ' item's Name with its suffix removed.
        If ListBox1.Items.Count < 2 Then Exit Sub
        If MessageBox.Show(CType(sender, ToolStripMenuItem).Name.Replace("ToolStripMenuItem", "") & Environment.NewLine & "に、並べ替えますか？",
                           "並べ替え",
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Warning) = vbNo Then Exit Sub

        ListBox1.BeginUpdate()

        Me.Enabled = False

        Dim Item_List As New List(Of String)
        Item_List.AddRange(ListBox1.Items.OfType(Of String).ToArray)
        ListBox1.Items.Clear()

        ' Sort uses the default string comparer for the current culture.
        If sender.Equals(昇順ToolStripMenuItem) OrElse sender.Equals(降順ToolStripMenuItem) Then
            ' Descending is the ascending sort reversed; the random order comes from RandomOrder.
            Item_List.Sort()

            If sender.Equals(降順ToolStripMenuItem) Then
                Item_List.Reverse()
            End If
        ElseIf sender.Equals(乱順ToolStripMenuItem) Then
            RandomOrder(Item_List)
        End If

        ListBox1.Items.AddRange(Item_List.ToArray)

        Item_List.Clear()
        Item_List = Nothing

        List_Label(True)

        ListBox1.EndUpdate()

        Me.Enabled = True

    End Sub

    Private Sub btnFolder_search_Stop_Flg_Click(sender As Object, e As EventArgs) Handles btnFolder_search_Stop_Flg.Click
        If MessageBox.Show("ファイルの検索を中止しますか？",
                           "検索中止の確認",
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Warning) = vbYes Then

            ' Disabling the button prevents a second confirmation; the next DragDrop clears the
            ' flag and the tick handler re-enables the button when it finishes.
            btnFolder_search_Stop_Flg.Enabled = False

            Folder_search_Stop_Flg = True
        End If
    End Sub

    Private Sub リスト内容の変更を保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles リスト内容の変更を保存ToolStripMenuItem.Click
        Button3_Click(Button9, Nothing)

    End Sub

    ''' <summary>
    ''' Converts each listed entry in order through frmPDFConvert. Success is tracked on a copy of
    ''' the items: an entry leaves ListBox1_Items when Convert_Image_to_PDF_ret is 0 or more, and at
    ''' the end the list is rebuilt from that copy, so only failed, skipped and unreached entries
    ''' remain.
    ''' </summary>
    Public Sub Start_process_Sub()

        process_Doing_Flg = True

        Panel1.Enabled = False
        並べ替えToolStripMenuItem.Enabled = False
        ListBox1.Enabled = False

        Dim Label1_Text As String = Label1.Text
        Label1.Text = "★★★連続PDF化中★★★"

        Dim ListBox1_Items As New ArrayList

        ' The loop reads ListBox1 itself, which stays unchanged until the rebuild, while removals
        ' go to this copy.
        ListBox1_Items.AddRange(ListBox1.Items)

        Try
            For ind = 0 To ListBox1.Items.Count - 1

                Dim Now_Path As String = ListBox1.Items(ind).ToString

                ListBox1.SelectedIndex = ind
                Label3.Text = (ind + 1).ToString

                ' A directory supplies its top-level files, since GetFiles without a search option
                ' does not recurse; an empty one is skipped and stays in the list.
                If Not IO.File.Exists(Now_Path) AndAlso IO.Directory.Exists(Now_Path) Then

                    'フォルダのとき
                    Convert_Image_FilePath_List = IO.Directory.GetFiles(Now_Path)

                    If Convert_Image_FilePath_List.Length = 0 Then
                        Continue For
                    End If

                ElseIf IO.File.Exists(Now_Path) AndAlso IO.Path.GetExtension(Now_Path).ToLower.EndsWith(".zip") Then
                    'zipファイル

                    ReDim Convert_Image_FilePath_List(0)
                    ' A zip file is passed as a one-element array holding the archive path.
                    Convert_Image_FilePath_List(0) = Now_Path

                Else
                    ' An entry that is gone since it was listed is left in the list as failed.
                    Continue For
                End If

                ' The PDF is named from the entry's last path part with any extension stripped:
                ' "D:\scan\b.zip" gives "b.pdf", and a folder named "Vol.1" gives "Vol.pdf".
                Output_pdf_Path = FilePath_Combine(IO.Path.GetFileNameWithoutExtension(Now_Path) & ".pdf")


                ' Progress text such as "複数処理:2/5" for the second of five entries, set together
                ' with frmPDFConvert_NoMsg_Flg before the modal dialog is shown.
                PDF_Folder_List_Count_Str = "複数処理:" & (ind + 1).ToString & "/" & ListBox1.Items.Count.ToString
                frmPDFConvert_NoMsg_Flg = True

                frmPDFConvert.ShowDialog()

                If Convert_Image_to_PDF_ret >= 0 Then
                    Try
                        ' ArrayList.Remove drops only the first equal path, so a path listed twice
                        ' leaves one copy after one success.
                        ListBox1_Items.Remove(Now_Path)
                    Catch ex As Exception

                    End Try
                End If


                ' Capture_Cancel_Flg ends the run after the current entry, so all later entries
                ' stay in the copy and in the list. An exception also ends the loop silently, with
                ' the same result.
                If Capture_Cancel_Flg Then
                    Exit For
                End If

            Next
        Catch ex As Exception

        End Try

        ListBox1.Items.Clear()

        If ListBox1_Items.Count > 0 Then
            ListBox1.Items.AddRange(ListBox1_Items.ToArray)
        Else
            ListBox1.Items.Clear()
        End If

        Dim PDF_Image_Max_Size_Str As String = ""
        If PDF_Image_Max_Size_Flg Then
            PDF_Image_Max_Size_Str = vbCrLf_str & "◆幅を" & PDF_Image_Max_Size.ToString & "pxに統一しています。"
        End If

        ' The failure count is the size of the copy: every entry not removed above, including
        ' skipped and unreached ones.
        If MessageBox.Show("連続PDF化処理が、終了しました。" & Environment.NewLine & PDF_Image_Max_Size_Str & Environment.NewLine & Environment.NewLine &
                           "処理失敗or未遂" & ListBox1_Items.Count & "項目" & Environment.NewLine &
                           "処理に失敗したものは、リストに残っております。" & Environment.NewLine & Environment.NewLine &
                           "出力したフォルダを開きますか？",
                           "処理終了",
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Information,
                           MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = vbYes Then

            Try
                ' UseShellExecute lets the folder path open in the shell's default viewer.
                Dim psi As New ProcessStartInfo(Output_pdf_Directory) With {
                         .UseShellExecute = True
                    }
                Process.Start(psi)
            Catch ex As Exception

            End Try

        End If


        ' The controls disabled at the start are re-enabled and process_Doing_Flg cleared whether
        ' or not the loop finished.
        Panel1.Enabled = True
        並べ替えToolStripMenuItem.Enabled = True
        ListBox1.Enabled = True
        Label1.Text = Label1_Text

        process_Doing_Flg = False

    End Sub

End Class
