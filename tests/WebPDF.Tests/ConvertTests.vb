Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Each test runs a real conversion through frmPDFConvert or frmMain inside Run_UI and then checks
''' the PDF pages it wrote to Out_Dir.
''' </summary>
Public Class ConvertTests
    Inherits TestBase

    <Fact>
    Public Sub Images_Of_Every_Kind_Give_One_Page_Each()
        ' The five formats get widths 40 to 80 so each page can be matched to its image by its
        ' width alone.
        Dim files() As String = {Make_Image("a.jpg", 40, 30), Make_Image("b.png", 50, 30), Make_Image("c.gif", 60, 30),
                                 Make_Image("d.bmp", 70, 30), Make_Image("e.webp", 80, 30)}
        ' The conversion thread takes this culture, whose decimal separator is a comma.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Run_UI(Sub()
                       Convert_Image_FilePath_List = files
                       Output_pdf_Path = FilePath_Combine("a.pdf")
                       Forms.frmPDFConvert.ShowDialog()
                   End Sub)
        Finally
            ' Nothing puts back the default culture for new threads, so later tests do not run
            ' under de-DE.
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
        ' Every file counts as one converted image, five in all.
        Assert.Equal(5, Convert_Image_to_PDF_ret)
        ' Each page is 0.75 times its image's pixel width, so 40 gives 30 and 80 gives 60; a wrong
        ' decimal separator under de-DE would show up here.
        Dim pages = Pdf_Pages(Path.Combine(Out_Dir, "a.pdf"))
        Assert.Equal({30, 37.5, 45, 52.5, 60}, pages.Select(Function(p) CDbl(p.Width)))
    End Sub

    <Fact>
    Public Sub An_Unreadable_Image_Gets_The_Placeholder_Page()
        Dim bad As String = Path.Combine(Work_Dir, "bad.jpg")
        ' A file named .jpg whose five bytes hold no decodable image.
        File.WriteAllBytes(bad, {&HFF, &HD8, 1, 2, 3})
        Dim cut As String = Make_Image("cut.webp", 80, 30)
        File.WriteAllBytes(cut, File.ReadAllBytes(cut).Take(100).ToArray) ' its header is whole
        ' The readable image comes first, so page one keeps its width of 30 and the two broken
        ' files follow it.
        Dim files() As String = {Make_Image("a.jpg", 40, 30), bad, cut}
        Run_UI(Sub()
                   Convert_Image_FilePath_List = files
                   Output_pdf_Path = FilePath_Combine("a.pdf")
                   Forms.frmPDFConvert.ShowDialog()
               End Sub)
        ' Unreadable images still count as converted, three in all.
        Assert.Equal(3, Convert_Image_to_PDF_ret)
        ' Both broken files give a page 48 wide rather than a width from their pixels; 30.0F makes
        ' the expected array Single, like p.Width.
        Assert.Equal({30.0F, 48, 48}, Pdf_Pages(Path.Combine(Out_Dir, "a.pdf")).Select(Function(p) p.Width))
    End Sub

    <Fact>
    Public Sub A_Zip_Gives_A_Page_For_Each_Image_In_It()
        Dim zip As String = Path.Combine(Work_Dir, "book.zip")
        Using archive As ZipArchive = ZipFile.Open(zip, ZipArchiveMode.Create)
            archive.CreateEntryFromFile(Make_Image("1.jpg", 40, 30), "1.jpg")
            archive.CreateEntryFromFile(Make_Image("2.webp", 80, 30), "2.webp")
            ' An empty entry that is not an image must not give a page, so the count stays at two.
            archive.CreateEntry("notes.txt")
        End Using
        Run_UI(Sub()
                   Convert_Image_FilePath_List = {zip}
                   Output_pdf_Path = FilePath_Combine("book.pdf")
                   Forms.frmPDFConvert.ShowDialog()
               End Sub)
        ' Only the two image entries in the zip give pages.
        Assert.Equal(2, Pdf_Pages(Path.Combine(Out_Dir, "book.pdf")).Count)
    End Sub

    <Fact>
    Public Sub Files_On_The_Command_Line_Convert_At_Start()
        Dim files() As String = {Make_Image("scan.jpg", 40, 30), Make_Image("next.png", 50, 30)}
        Run_UI(Sub()
                   ' Set before Show, because Load reads the list when Show raises it.
                   Forms.frmMain.CommandLine_Files = files
                   Forms.frmMain.Show()
                   Forms.frmMain.Close()
               End Sub)
        ' Load names the PDF after the first file, so both images land in scan.pdf.
        Assert.Equal(2, Pdf_Pages(Path.Combine(Out_Dir, "scan.pdf")).Count)
        ' Load clears frmPDFConvert_NoMsg_Flg before the dialog, so the completion message is the
        ' first one answered.
        Assert.Equal("処理完了", Answered.First)
    End Sub
End Class

Public Class OverwriteTests
    Inherits TestBase

    <Fact>
    Public Sub Numbered_Mode_Writes_Name_0()
        ' Mode 2 never overwrites: an existing name gets a number instead.
        Output_Overwrite_Save_Flg = 2
        Dim jpg As String = Make_Image("page.jpg", 40, 30)
        Run_UI(Sub()
                   For i As Integer = 1 To 2
                       Convert_Image_FilePath_List = {jpg}
                       Output_pdf_Path = FilePath_Combine("page.pdf")
                       Forms.frmPDFConvert.ShowDialog()
                   Next
               End Sub)
        ' The second run finds page.pdf already there and writes page[0].pdf beside it.
        Assert.Equal({"page.pdf", "page[0].pdf"}, IO.Directory.GetFiles(Out_Dir).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
    End Sub

    ''' <summary>
    ''' In a conversion the question comes from the worker thread; here the rule is asked directly.
    ''' </summary>
    Private Function Path_For_Existing(ByVal flag As Byte) As String
        ' Mode 1 overwrites without asking; mode 0 asks, keeps the name on Yes and numbers it on
        ' No.
        Output_Overwrite_Save_Flg = flag
        Output_pdf_Path = IO.Path.Combine(Out_Dir, "page.pdf")
        ' An empty file is enough to make the path exist, so the check has a name to keep or
        ' number.
        IO.File.WriteAllText(Output_pdf_Path, "")
        Run_UI(Sub() Output_pdf_Path_Overwrite_Check())
        Return IO.Path.GetFileName(Output_pdf_Path)
    End Function

    <Fact>
    Public Sub Overwrite_Mode_And_Ask_Mode_Keep_Or_Number_The_Name()
        Assert.Equal("page.pdf", Path_For_Existing(1))
        ' Overwrite mode shows no question at all.
        Assert.Empty(Answered)
        Answers("上書きの確認") = DialogResult.Yes
        Assert.Equal("page.pdf", Path_For_Existing(0))
        Answers("上書きの確認") = DialogResult.No
        Assert.Equal("page[0].pdf", Path_For_Existing(0))
        ' Ask mode asked once in each of its two calls.
        Assert.Equal(2, Answered.Count)
    End Sub
End Class

Public Class BatchListTests
    Inherits TestBase

    <Fact>
    Public Sub The_List_Is_Saved_And_Loaded_Back()
        ' The image is made inside a trip folder, and that folder is the entry listed.
        Dim folder As String = IO.Path.GetDirectoryName(Make_Image("a.jpg", 40, 30, IO.Path.Combine(Work_Dir, "trip")))
        Dim zip As String = IO.Path.Combine(Work_Dir, "book.zip")
        ' A zip with no entries is still a file that exists, so it stays in the list.
        IO.Compression.ZipFile.Open(zip, IO.Compression.ZipArchiveMode.Create).Dispose()
        Dim loaded As New List(Of String)
        Run_UI(Sub()
                   With Forms.frmListUpDlg
                       .Show()
                       ' The third entry names a path that does not exist.
                       .ListBox1.Items.AddRange({folder, zip, IO.Path.Combine(Work_Dir, "gone")})
                       .Button9.PerformClick()
                       .Close()
                   End With
                   Forms.frmListUpDlg.Show()
                   loaded.AddRange(Forms.frmListUpDlg.ListBox1.Items.Cast(Of String))
                   Forms.frmListUpDlg.Close()
               End Sub)
        ' Loading drops the entry whose path is gone, keeping the order of the rest.
        Assert.Equal({folder, zip}, loaded)
        Dim list_file As String = IO.Path.Combine(modINI関係.App_Path, "PDFConvert_DirList.txt")
        ' Saving writes every entry, the missing one too, each followed by $$$; only loading
        ' filters.
        Assert.Equal(folder & "$$$" & zip & "$$$" & IO.Path.Combine(Work_Dir, "gone") & "$$$", IO.File.ReadAllText(list_file))
        Assert.Equal("保存終了", Answered.Last)

        IO.File.Delete(list_file)
        ' A folder standing at the list file's path makes the write fail.
        IO.Directory.CreateDirectory(list_file) ' the list can't be written there
        Run_UI(Sub()
                   Forms.frmListUpDlg.Show()
                   Forms.frmListUpDlg.ListBox1.Items.Add(folder)
                   Forms.frmListUpDlg.Button9.PerformClick()
                   Forms.frmListUpDlg.Close()
               End Sub)
        Assert.Equal("保存失敗", Answered.Last)
    End Sub

    <Fact>
    Public Sub A_Batch_Converts_Each_Entry_And_Keeps_The_Failed_Ones()
        Dim trip As String = IO.Path.GetDirectoryName(Make_Image("a.jpg", 40, 30, IO.Path.Combine(Work_Dir, "trip")))
        Make_Image("b.png", 40, 30, trip)
        Dim party As String = IO.Path.GetDirectoryName(Make_Image("c.jpg", 40, 30, IO.Path.Combine(Work_Dir, "party")))
        Dim empty As String = IO.Directory.CreateDirectory(IO.Path.Combine(Work_Dir, "empty")).FullName
        ' Nothing is ever created at this path.
        Dim gone As String = IO.Path.Combine(Work_Dir, "gone") ' a folder gone since it was listed
        Answers("開始の確認") = DialogResult.Yes
        ' Any form other than the two under test is closed as soon as it opens.
        On_Form = Sub(f)
                      If TypeOf f IsNot frmListUpDlg AndAlso TypeOf f IsNot frmPDFConvert Then f.Close() ' a file dialog
                  End Sub
        Dim left As New List(Of String)
        Run_UI(Sub()
                   With Forms.frmListUpDlg
                       .Show()
                       .ListBox1.Items.AddRange({trip, gone, empty, party})
                       .Button3.PerformClick()
                       left.AddRange(.ListBox1.Items.Cast(Of String))
                       .Close()
                   End With
               End Sub)
        ' Only the entries that gave no PDF stay in the list: the missing folder and the folder
        ' with no images.
        Assert.Equal({gone, empty}, left)
        Assert.False(IO.File.Exists(IO.Path.Combine(Out_Dir, "gone.pdf")))
        ' The trip folder holds two images, so its PDF has two pages; party has one.
        Assert.Equal(2, Pdf_Pages(IO.Path.Combine(Out_Dir, "trip.pdf")).Count)
        Assert.Single(Pdf_Pages(IO.Path.Combine(Out_Dir, "party.pdf")))
        Assert.Equal("処理終了", Answered.Last)
    End Sub
End Class
