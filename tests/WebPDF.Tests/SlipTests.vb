Imports System.IO

Public Class SlipTests
    Inherits TestBase

    ''' <summary>
    ''' Runs the conversion dialog modally on a UI thread of its own for the given files, then reads
    ''' the page sizes of out.pdf from Out_Dir, which TestBase makes the output folder.
    ''' </summary>
    Private Function Convert(ByVal files() As String) As List(Of SizeF)
        Run_UI(Sub()
                   Convert_Image_FilePath_List = files
                   Output_pdf_Path = FilePath_Combine("out.pdf")
                   Forms.frmPDFConvert.ShowDialog()
               End Sub)
        Return Pdf_Pages(Path.Combine(Out_Dir, "out.pdf"))
    End Function

    <Fact>
    Public Sub A4_Split_Keeps_An_Image_No_Taller_Than_A_Page_Whole()
        Image_chop_To_A4_Rate_Flg = 1
        Image_chop_To_A4_Rate_num = 100
        ' The 300 x 400 image is 1.33 times as high as it is wide, which is under A4's 297 / 210 ≈
        ' 1.414, so it stays one page; each pixel becomes 0.75 point, giving 225 x 300.
        Assert.Equal({New SizeF(225, 300)}, Convert({Make_Image("a.jpg", 300, 400)}))
    End Sub

    <Fact>
    Public Sub A4_Split_Keeps_Every_Piece_Unless_Blank_Pages_Are_Removed()
        Dim tall As String = Path.Combine(Work_Dir, "tall.png")
        Using bmp As New Bitmap(200, 900)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' Only the top half is drawn on, so rows 450 to 899 stay white.
                g.FillEllipse(Brushes.SteelBlue, 0, 0, 200, 450)
            End Using
            bmp.Save(tall, Imaging.ImageFormat.Png)
        End Using
        Image_chop_To_A4_Rate_Flg = 1
        ' The second Convert below writes out.pdf again.
        Output_Overwrite_Save_Flg = 1
        chkBlankOut_Flg = 0
        ' An A4 piece of a 200-wide image is about 283 high, so 900 rows give pieces starting at
        ' 0, 283, 566 and 849; only the first two touch the ellipse, so removing blank pages
        ' leaves 2.
        Assert.Equal(4, Convert({tall}).Count)
        chkBlankOut_Flg = 1
        Assert.Equal(2, Convert({tall}).Count)
    End Sub

    <Fact>
    Public Sub A4_Split_Cuts_A_Height_Of_Whole_Pages_Into_Whole_Pages()
        Image_chop_To_A4_Rate_Flg = 1
        ' 594 is exactly twice the A4 height of 297 for a width of 210, so no short piece is left;
        ' 210 and 297 times 0.75 give 157.5 x 222.75.
        Assert.Equal({New SizeF(157.5, 222.75), New SizeF(157.5, 222.75)}, Convert({Make_Image("a.png", 210, 594)})) ' pages of 297
    End Sub

    <Fact>
    Public Sub Cancelling_The_First_Conversion_Ends_The_Batch_And_The_Next_Start_Clears_It()
        Dim folders As New List(Of String)
        For Each name As String In {"a", "b", "c"}
            For i As Integer = 1 To 40
                Make_Image(i & ".png", 800, 800, Path.Combine(Work_Dir, name))
            Next
            folders.Add(Path.Combine(Work_Dir, name))
        Next
        Answers("開始の確認") = DialogResult.Yes
        Answers("処理中止") = DialogResult.Yes
        Dim clicked As Boolean = False
        ' On_Form runs on every timer tick, so clicked makes Button1 be pressed on the first
        ' conversion form only.
        On_Form = Sub(f)
                      If TypeOf f Is frmPDFConvert AndAlso Not clicked Then
                          clicked = True
                          DirectCast(f, frmPDFConvert).Button1.PerformClick()
                      End If
                  End Sub
        Dim left As New List(Of String)
        Run_UI(Sub()
                   With Forms.frmListUpDlg
                       .Show()
                       .ListBox1.Items.AddRange(folders.ToArray)
                       .Button3.PerformClick()
                       left.AddRange(.ListBox1.Items.Cast(Of String))
                       .Close()
                   End With
               End Sub)
        Assert.Equal(folders, left)
        Assert.Equal(1, Capture_Cancel_Flg)
        Assert.Empty(Directory.GetFiles(Out_Dir))
        On_Form = Sub(f)
                  End Sub
        Assert.Single(Convert({Make_Image("a.jpg", 40, 30)}))
        Assert.Equal(0, Capture_Cancel_Flg)
    End Sub
End Class
