<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmListUpDlg
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.リスト内容の変更を保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ＯＫToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.キャンセルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.並べ替えToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.昇順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.降順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.乱順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.btnFolder_search_Stop_Flg = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(17, 59)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(434, 308)
        Me.ListBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "まとめ一覧対象リスト"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(384, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 22)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "/ 999"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(239, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 22)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "999"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.MistyRose
        Me.Button2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button2.Location = New System.Drawing.Point(16, 9)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(185, 35)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "フォルダ指定"
        Me.ToolTip1.SetToolTip(Me.Button2, "サムネイル一覧にしたいリストに加える" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "画像ファイルが" &
        "入っているフォルダを、選択するボタンです。")
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(215, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(301, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "■この窓へ、フォルダ、または、zipファイルのD＆Dも、可能です。"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(84, 132)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(119, 28)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "リストのクリア"
        Me.ToolTip1.SetToolTip(Me.Button4, "リストの項目をすべて削除します")
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.Gainsboro
        Me.Button5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button5.Location = New System.Drawing.Point(119, 296)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(82, 29)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me.Button5, "最後の保存以降からのリストの内容の変更を保存せずに" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "リストアップ画面を閉" &
        "じます。")
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(83, 98)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(119, 28)
        Me.Button6.TabIndex = 4
        Me.Button6.Text = "選択項目の削除"
        Me.ToolTip1.SetToolTip(Me.Button6, "リストで選択中の項目を削除します")
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(16, 53)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(185, 39)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "zipファイル選択"
        Me.ToolTip1.SetToolTip(Me.Button1, "サムネイル一覧にしたいリストに加える" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "画像ファイルを、" &
        "選択するボタンです。")
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.PeachPuff
        Me.Button3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button3.Location = New System.Drawing.Point(18, 221)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(185, 69)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "PDFの連続作成" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "処理開始"
        Me.ToolTip1.SetToolTip(Me.Button3, "リストの内容の変更を保存してから、サムネイル作成処理を開始します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "■「出力画像ファイルの並べ替え」設定が、「なし」の場合のみ、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "このリストの並び順引き継がれまるように、優先付けしております。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "■「出力画像ファイルの並べ替え」設定が、「なし」の場合以外の場合は、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "そちらの設定が、このリストの並びよりも、優先されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "■保存したリストの内容は、ソフトを閉じても、引き継がれます。")
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(16, 132)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(59, 28)
        Me.Button7.TabIndex = 4
        Me.Button7.Text = "↓"
        Me.ToolTip1.SetToolTip(Me.Button7, "リストで選択中の項目を、１つ上に繰り下げます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（複数選択して" &
        "いる場合は、一番上の項目のみ操作できます）")
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(16, 98)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(59, 28)
        Me.Button8.TabIndex = 4
        Me.Button8.Text = "↑"
        Me.ToolTip1.SetToolTip(Me.Button8, "リストで選択中の項目を、１つ上に繰り上げます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（複数選択して" &
        "いる場合は、一番上の項目のみ操作できます）")
        Me.Button8.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.並べ替えToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(675, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.リスト内容の変更を保存ToolStripMenuItem, Me.ToolStripMenuItem1, Me.ＯＫToolStripMenuItem, Me.キャンセルToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.ファイルToolStripMenuItem.Text = "ファイル"
        '
        'リスト内容の変更を保存ToolStripMenuItem
        '
        Me.リスト内容の変更を保存ToolStripMenuItem.Name = "リスト内容の変更を保存ToolStripMenuItem"
        Me.リスト内容の変更を保存ToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.リスト内容の変更を保存ToolStripMenuItem.Text = "リスト内容の変更を保存"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(200, 6)
        '
        'ＯＫToolStripMenuItem
        '
        Me.ＯＫToolStripMenuItem.Name = "ＯＫToolStripMenuItem"
        Me.ＯＫToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.ＯＫToolStripMenuItem.Text = "サムネイル作成処理を開始"
        '
        'キャンセルToolStripMenuItem
        '
        Me.キャンセルToolStripMenuItem.Name = "キャンセルToolStripMenuItem"
        Me.キャンセルToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.キャンセルToolStripMenuItem.Text = "キャンセル"
        '
        '並べ替えToolStripMenuItem
        '
        Me.並べ替えToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.昇順ToolStripMenuItem, Me.降順ToolStripMenuItem, Me.乱順ToolStripMenuItem})
        Me.並べ替えToolStripMenuItem.Name = "並べ替えToolStripMenuItem"
        Me.並べ替えToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.並べ替えToolStripMenuItem.Text = "並べ替え"
        '
        '昇順ToolStripMenuItem
        '
        Me.昇順ToolStripMenuItem.Name = "昇順ToolStripMenuItem"
        Me.昇順ToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.昇順ToolStripMenuItem.Text = "昇順"
        '
        '降順ToolStripMenuItem
        '
        Me.降順ToolStripMenuItem.Name = "降順ToolStripMenuItem"
        Me.降順ToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.降順ToolStripMenuItem.Text = "降順"
        '
        '乱順ToolStripMenuItem
        '
        Me.乱順ToolStripMenuItem.Name = "乱順ToolStripMenuItem"
        Me.乱順ToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.乱順ToolStripMenuItem.Text = "ランダム"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(19, 389)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(643, 14)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Label4"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(19, 370)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(643, 14)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Label4"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button9)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.Button8)
        Me.Panel1.Controls.Add(Me.Button6)
        Me.Panel1.Controls.Add(Me.Button7)
        Me.Panel1.Location = New System.Drawing.Point(460, 41)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(212, 328)
        Me.Panel1.TabIndex = 8
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.Gainsboro
        Me.Button9.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button9.Location = New System.Drawing.Point(83, 186)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(118, 29)
        Me.Button9.TabIndex = 4
        Me.Button9.Text = "リスト保存"
        Me.ToolTip1.SetToolTip(Me.Button9, "リストの内容の変更を保存します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "■保存したリストの内容は、ソフトを閉じても" &
        "、引き継がれます。")
        Me.Button9.UseVisualStyleBackColor = False
        '
        'btnFolder_search_Stop_Flg
        '
        Me.btnFolder_search_Stop_Flg.BackColor = System.Drawing.Color.LightGreen
        Me.btnFolder_search_Stop_Flg.Location = New System.Drawing.Point(539, 50)
        Me.btnFolder_search_Stop_Flg.Name = "btnFolder_search_Stop_Flg"
        Me.btnFolder_search_Stop_Flg.Size = New System.Drawing.Size(92, 25)
        Me.btnFolder_search_Stop_Flg.TabIndex = 14
        Me.btnFolder_search_Stop_Flg.Text = "検索中止"
        Me.btnFolder_search_Stop_Flg.UseVisualStyleBackColor = False
        Me.btnFolder_search_Stop_Flg.Visible = False
        '
        'frmListUpDlg
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(675, 412)
        Me.Controls.Add(Me.btnFolder_search_Stop_Flg)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmListUpDlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ＯＫToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents キャンセルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 並べ替えToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 昇順ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 降順ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 乱順ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label4 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents btnFolder_search_Stop_Flg As Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button9 As Button
    Friend WithEvents リスト内容の変更を保存ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
End Class
