Imports System.IO
Imports System.Net

Public Class WebTests
    Inherits TestBase

    Private ReadOnly Server As New HttpListener
    Private ReadOnly Page_URL As String

    ''' <summary>Serves a long page at /page.html on this machine; anything else is 404.</summary>
    Public Sub New()
        ' Binding port 0 lets the system pick a free port; the probe is stopped so that
        ' HttpListener can take that port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Page_URL = "http://localhost:" & port & "/page.html"
        Server.Prefixes.Add("http://localhost:" & port & "/")
        Server.Start()
        ' Three hundred paragraphs make the page taller than one A4 page, which the tests rely on.
        Dim lines = Enumerable.Range(1, 300).Select(Function(i) "<p>行 " & i & ": WebPDF のテストページ</p>")
        Dim html As Byte() = Text.Encoding.UTF8.GetBytes("<html><body>" & String.Concat(lines) & "</body></html>")
        ' GetContext blocks until a request arrives; once Dispose closes Server it throws, which
        ' ends the loop.
        Threading.Tasks.Task.Run(Sub()
                                     Do While Server.IsListening
                                         Dim context As HttpListenerContext
                                         Try
                                             context = Server.GetContext()
                                         Catch ex As Exception
                                             Exit Do
                                         End Try
                                         ' Any other path, such as /gone.html, gets 404.
                                         If context.Request.Url.AbsolutePath = "/page.html" Then
                                             context.Response.ContentType = "text/html; charset=utf-8"
                                             context.Response.OutputStream.Write(html, 0, html.Length)
                                         Else
                                             context.Response.StatusCode = 404
                                         End If
                                         context.Response.Close()
                                     Loop
                                 End Sub)
    End Sub

    ''' <summary>
    ''' With no files, Button3 is pressed and the URL it asks for comes from InputBox_Answer;
    ''' Wait_For gives up after 30 seconds without its result being checked, so a timeout shows up
    ''' in the asserts on Answered.
    ''' </summary>
    Private Sub Start_frmMain(ByVal files() As String)
        Run_UI(Sub()
                   Forms.frmMain.CommandLine_Files = files
                   Forms.frmMain.Show()
                   If files.Length = 0 Then Forms.frmMain.Button3.PerformClick()
                   Wait_For(Function() Answered.Count > 0)
                   Forms.frmMain.Close()
               End Sub)
    End Sub

    Public Overrides Sub Dispose()
        ' Closing the listener first stops the serving loop before the base class deletes
        ' Work_Dir.
        Server.Close()
        MyBase.Dispose()
    End Sub

    <Fact>
    Public Sub A_Long_Page_Gives_A4_Pages_Named_After_The_Host()
        InputBox_Answer = Page_URL
        Start_frmMain({})
        Assert.Equal({"処理完了"}, Answered)
        ' The file is named after the URL's host, localhost.
        Dim pages = Pdf_Pages(Path.Combine(Out_Dir, "localhost.pdf"))
        Assert.True(pages.Count > 1)
        ' A4 is 297 / 210 ≈ 1.414 times as high as it is wide; the last page holds what is left of
        ' the page and may be shorter.
        Assert.All(pages.Take(pages.Count - 1), Sub(p) Assert.InRange(p.Height / p.Width, 1.41, 1.42))
    End Sub

    <Fact>
    Public Sub A_Bad_Url_Or_A_Missing_Page_Gives_No_Pdf()
        InputBox_Answer = "abc"
        Start_frmMain({})
        Assert.Equal({"URLエラー"}, Answered)
        InputBox_Answer = Page_URL.Replace("page", "gone")
        ' Answered keeps every caption from earlier runs in this test, so it is emptied before the
        ' second run.
        Answered.Clear()
        Start_frmMain({})
        Assert.Equal({"接続エラー"}, Answered)
        Assert.Empty(Directory.GetFiles(Out_Dir))
    End Sub

    <Fact>
    Public Sub An_Internet_Shortcut_On_The_Command_Line_Goes_The_Web_Way()
        Dim shortcut As String = Path.Combine(Work_Dir, "ページ.url")
        ' A .url file is an INI-style [InternetShortcut] section whose URL= line names the page;
        ' given on the command line, it needs no input box.
        File.WriteAllText(shortcut, "[InternetShortcut]" & vbCrLf & "URL=" & Page_URL & vbCrLf)
        Start_frmMain({shortcut})
        Assert.True(Pdf_Pages(Path.Combine(Out_Dir, "localhost.pdf")).Count > 1)
    End Sub
End Class
