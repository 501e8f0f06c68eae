Public Class frmInputBox

    Private Sub frmInputBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = InputBox_title
        Label1.Text = InputBox_text
        TextBox1.Text = InputBox_default_str
        TextBox1.SelectAll()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        InputBox_Str = TextBox1.Text
        Me.Close()
    End Sub

    ''' <summary>
    ''' InputBox_Str is left as InputBox_Show cleared it, so the caller gets "".
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
