<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudJpegQuality = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbSortOrder = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtOutputFolder = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbOverwrite = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbPDFVersion = New System.Windows.Forms.ComboBox()
        Me.chkImageMaxSize = New System.Windows.Forms.CheckBox()
        Me.nudImageMaxSize = New System.Windows.Forms.NumericUpDown()
        Me.chkChopA4 = New System.Windows.Forms.CheckBox()
        Me.nudChopA4Rate = New System.Windows.Forms.NumericUpDown()
        Me.chkBlankOut = New System.Windows.Forms.CheckBox()
        Me.chkExifOrientation = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nudBrowserWidth = New System.Windows.Forms.NumericUpDown()
        Me.chkMinCapture = New System.Windows.Forms.CheckBox()
        Me.nudMinCaptureWidth = New System.Windows.Forms.NumericUpDown()
        Me.nudMinCaptureHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.nudMaxCaptureWidth = New System.Windows.Forms.NumericUpDown()
        Me.chkMaxCaptureHeight = New System.Windows.Forms.CheckBox()
        Me.nudMaxCaptureHeight = New System.Windows.Forms.NumericUpDown()
        Me.chkDeleteCache = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudJpegQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudImageMaxSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudChopA4Rate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBrowserWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMinCaptureWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMinCaptureHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxCaptureWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxCaptureHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.PeachPuff
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(12, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(230, 48)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "画像・zipファイル→PDF"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Linen
        Me.Button2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button2.Location = New System.Drawing.Point(12, 66)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(230, 48)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "フォルダ・zipの連続PDF化"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.LightCyan
        Me.Button3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button3.Location = New System.Drawing.Point(12, 120)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(230, 48)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Webページ→PDF"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 282)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(230, 36)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "IE11として動作するように登録する"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(12, 228)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(230, 48)
        Me.Button9.TabIndex = 4
        Me.Button9.Text = "「送る」"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.nudJpegQuality)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbSortOrder)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtOutputFolder)
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmbOverwrite)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cmbPDFVersion)
        Me.GroupBox1.Controls.Add(Me.chkImageMaxSize)
        Me.GroupBox1.Controls.Add(Me.nudImageMaxSize)
        Me.GroupBox1.Controls.Add(Me.chkChopA4)
        Me.GroupBox1.Controls.Add(Me.nudChopA4Rate)
        Me.GroupBox1.Controls.Add(Me.chkBlankOut)
        Me.GroupBox1.Controls.Add(Me.chkExifOrientation)
        Me.GroupBox1.Location = New System.Drawing.Point(256, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(372, 296)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "PDFの設定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "JPEG品質"
        '
        'nudJpegQuality
        '
        Me.nudJpegQuality.Location = New System.Drawing.Point(230, 20)
        Me.nudJpegQuality.Name = "nudJpegQuality"
        Me.nudJpegQuality.Size = New System.Drawing.Size(80, 19)
        Me.nudJpegQuality.TabIndex = 11
        Me.nudJpegQuality.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudJpegQuality.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "画像の並べ替え"
        '
        'cmbSortOrder
        '
        Me.cmbSortOrder.Location = New System.Drawing.Point(230, 47)
        Me.cmbSortOrder.Name = "cmbSortOrder"
        Me.cmbSortOrder.Size = New System.Drawing.Size(130, 19)
        Me.cmbSortOrder.TabIndex = 12
        Me.cmbSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSortOrder.FormattingEnabled = True
        Me.cmbSortOrder.Items.AddRange(New Object() {"なし", "名前昇順", "名前降順", "名前の長さ順", "作成日時", "更新日時", "アクセス日時"})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "出力先フォルダ"
        '
        'txtOutputFolder
        '
        Me.txtOutputFolder.Location = New System.Drawing.Point(10, 101)
        Me.txtOutputFolder.Name = "txtOutputFolder"
        Me.txtOutputFolder.Size = New System.Drawing.Size(280, 19)
        Me.txtOutputFolder.TabIndex = 13
        Me.txtOutputFolder.ReadOnly = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(296, 99)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 23)
        Me.Button5.TabIndex = 14
        Me.Button5.Text = "参照..."
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 132)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "同名のPDFがあるとき"
        '
        'cmbOverwrite
        '
        Me.cmbOverwrite.Location = New System.Drawing.Point(230, 128)
        Me.cmbOverwrite.Name = "cmbOverwrite"
        Me.cmbOverwrite.Size = New System.Drawing.Size(130, 19)
        Me.cmbOverwrite.TabIndex = 15
        Me.cmbOverwrite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOverwrite.FormattingEnabled = True
        Me.cmbOverwrite.Items.AddRange(New Object() {"毎回確認", "上書き", "連番"})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "PDFのバージョン"
        '
        'cmbPDFVersion
        '
        Me.cmbPDFVersion.Location = New System.Drawing.Point(230, 155)
        Me.cmbPDFVersion.Name = "cmbPDFVersion"
        Me.cmbPDFVersion.Size = New System.Drawing.Size(80, 19)
        Me.cmbPDFVersion.TabIndex = 16
        Me.cmbPDFVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPDFVersion.FormattingEnabled = True
        Me.cmbPDFVersion.Items.AddRange(New Object() {"1.3", "1.4", "1.5", "1.6", "1.7"})
        '
        'chkImageMaxSize
        '
        Me.chkImageMaxSize.Location = New System.Drawing.Point(10, 182)
        Me.chkImageMaxSize.Name = "chkImageMaxSize"
        Me.chkImageMaxSize.Size = New System.Drawing.Size(215, 20)
        Me.chkImageMaxSize.TabIndex = 17
        Me.chkImageMaxSize.Text = "幅を統一する (px)"
        Me.chkImageMaxSize.UseVisualStyleBackColor = True
        '
        'nudImageMaxSize
        '
        Me.nudImageMaxSize.Location = New System.Drawing.Point(230, 182)
        Me.nudImageMaxSize.Name = "nudImageMaxSize"
        Me.nudImageMaxSize.Size = New System.Drawing.Size(80, 19)
        Me.nudImageMaxSize.TabIndex = 18
        Me.nudImageMaxSize.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudImageMaxSize.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'chkChopA4
        '
        Me.chkChopA4.Location = New System.Drawing.Point(10, 209)
        Me.chkChopA4.Name = "chkChopA4"
        Me.chkChopA4.Size = New System.Drawing.Size(215, 20)
        Me.chkChopA4.TabIndex = 19
        Me.chkChopA4.Text = "縦長画像をA4に分割 (高さ/幅 %)"
        Me.chkChopA4.UseVisualStyleBackColor = True
        '
        'nudChopA4Rate
        '
        Me.nudChopA4Rate.Location = New System.Drawing.Point(230, 209)
        Me.nudChopA4Rate.Name = "nudChopA4Rate"
        Me.nudChopA4Rate.Size = New System.Drawing.Size(80, 19)
        Me.nudChopA4Rate.TabIndex = 20
        Me.nudChopA4Rate.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudChopA4Rate.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'chkBlankOut
        '
        Me.chkBlankOut.Location = New System.Drawing.Point(10, 236)
        Me.chkBlankOut.Name = "chkBlankOut"
        Me.chkBlankOut.Size = New System.Drawing.Size(350, 20)
        Me.chkBlankOut.TabIndex = 21
        Me.chkBlankOut.Text = "分割した単色のページを除く"
        Me.chkBlankOut.UseVisualStyleBackColor = True
        '
        'chkExifOrientation
        '
        Me.chkExifOrientation.Location = New System.Drawing.Point(10, 263)
        Me.chkExifOrientation.Name = "chkExifOrientation"
        Me.chkExifOrientation.Size = New System.Drawing.Size(350, 20)
        Me.chkExifOrientation.TabIndex = 22
        Me.chkExifOrientation.Text = "Exifの向き情報で回転する"
        Me.chkExifOrientation.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.nudBrowserWidth)
        Me.GroupBox2.Controls.Add(Me.chkMinCapture)
        Me.GroupBox2.Controls.Add(Me.nudMinCaptureWidth)
        Me.GroupBox2.Controls.Add(Me.nudMinCaptureHeight)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.nudMaxCaptureWidth)
        Me.GroupBox2.Controls.Add(Me.chkMaxCaptureHeight)
        Me.GroupBox2.Controls.Add(Me.nudMaxCaptureHeight)
        Me.GroupBox2.Controls.Add(Me.chkDeleteCache)
        Me.GroupBox2.Location = New System.Drawing.Point(256, 316)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(372, 161)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Webページのキャプチャー設定"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "ブラウザの幅 (px)"
        '
        'nudBrowserWidth
        '
        Me.nudBrowserWidth.Location = New System.Drawing.Point(230, 20)
        Me.nudBrowserWidth.Name = "nudBrowserWidth"
        Me.nudBrowserWidth.Size = New System.Drawing.Size(80, 19)
        Me.nudBrowserWidth.TabIndex = 23
        Me.nudBrowserWidth.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.nudBrowserWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'chkMinCapture
        '
        Me.chkMinCapture.Location = New System.Drawing.Point(10, 47)
        Me.chkMinCapture.Name = "chkMinCapture"
        Me.chkMinCapture.Size = New System.Drawing.Size(215, 20)
        Me.chkMinCapture.TabIndex = 24
        Me.chkMinCapture.Text = "最小サイズ 幅 / 高さ"
        Me.chkMinCapture.UseVisualStyleBackColor = True
        '
        'nudMinCaptureWidth
        '
        Me.nudMinCaptureWidth.Location = New System.Drawing.Point(230, 47)
        Me.nudMinCaptureWidth.Name = "nudMinCaptureWidth"
        Me.nudMinCaptureWidth.Size = New System.Drawing.Size(62, 19)
        Me.nudMinCaptureWidth.TabIndex = 25
        Me.nudMinCaptureWidth.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.nudMinCaptureWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'nudMinCaptureHeight
        '
        Me.nudMinCaptureHeight.Location = New System.Drawing.Point(298, 47)
        Me.nudMinCaptureHeight.Name = "nudMinCaptureHeight"
        Me.nudMinCaptureHeight.Size = New System.Drawing.Size(62, 19)
        Me.nudMinCaptureHeight.TabIndex = 26
        Me.nudMinCaptureHeight.Maximum = New Decimal(New Integer() {30000, 0, 0, 0})
        Me.nudMinCaptureHeight.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "最大の幅 (px)"
        '
        'nudMaxCaptureWidth
        '
        Me.nudMaxCaptureWidth.Location = New System.Drawing.Point(230, 74)
        Me.nudMaxCaptureWidth.Name = "nudMaxCaptureWidth"
        Me.nudMaxCaptureWidth.Size = New System.Drawing.Size(80, 19)
        Me.nudMaxCaptureWidth.TabIndex = 27
        Me.nudMaxCaptureWidth.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.nudMaxCaptureWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'chkMaxCaptureHeight
        '
        Me.chkMaxCaptureHeight.Location = New System.Drawing.Point(10, 101)
        Me.chkMaxCaptureHeight.Name = "chkMaxCaptureHeight"
        Me.chkMaxCaptureHeight.Size = New System.Drawing.Size(215, 20)
        Me.chkMaxCaptureHeight.TabIndex = 28
        Me.chkMaxCaptureHeight.Text = "最大の高さ (px)"
        Me.chkMaxCaptureHeight.UseVisualStyleBackColor = True
        '
        'nudMaxCaptureHeight
        '
        Me.nudMaxCaptureHeight.Location = New System.Drawing.Point(230, 101)
        Me.nudMaxCaptureHeight.Name = "nudMaxCaptureHeight"
        Me.nudMaxCaptureHeight.Size = New System.Drawing.Size(80, 19)
        Me.nudMaxCaptureHeight.TabIndex = 29
        Me.nudMaxCaptureHeight.Maximum = New Decimal(New Integer() {30000, 0, 0, 0})
        Me.nudMaxCaptureHeight.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'chkDeleteCache
        '
        Me.chkDeleteCache.Location = New System.Drawing.Point(10, 128)
        Me.chkDeleteCache.Name = "chkDeleteCache"
        Me.chkDeleteCache.Size = New System.Drawing.Size(350, 20)
        Me.chkDeleteCache.TabIndex = 30
        Me.chkDeleteCache.Text = "起動時にブラウザのキャッシュを削除する"
        Me.chkDeleteCache.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 484)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMain"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudJpegQuality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudImageMaxSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudChopA4Rate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBrowserWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMinCaptureWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMinCaptureHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxCaptureWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxCaptureHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudJpegQuality As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbSortOrder As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbOverwrite As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbPDFVersion As System.Windows.Forms.ComboBox
    Friend WithEvents chkImageMaxSize As System.Windows.Forms.CheckBox
    Friend WithEvents nudImageMaxSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkChopA4 As System.Windows.Forms.CheckBox
    Friend WithEvents nudChopA4Rate As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkBlankOut As System.Windows.Forms.CheckBox
    Friend WithEvents chkExifOrientation As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nudBrowserWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMinCapture As System.Windows.Forms.CheckBox
    Friend WithEvents nudMinCaptureWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMinCaptureHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nudMaxCaptureWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMaxCaptureHeight As System.Windows.Forms.CheckBox
    Friend WithEvents nudMaxCaptureHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDeleteCache As System.Windows.Forms.CheckBox

End Class
