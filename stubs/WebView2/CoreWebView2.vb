' Stand-in for the Microsoft.Web.WebView2.Core types of the Microsoft.Web.WebView2 package that
' frmMain calls. Navigate downloads the page and keeps its text (tags, scripts and styles
' dropped); CapturePreviewAsync draws that text, black on white, at the control's size.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace Microsoft.Web.WebView2.Core

    Public Enum CoreWebView2CapturePreviewImageFormat
        Png
        Jpeg
    End Enum

    Public Class CoreWebView2Environment

        ''' <summary>Makes the user data folder, where the real browser keeps its cache.</summary>
        Public Shared Function CreateAsync(Optional ByVal browserExecutableFolder As String = Nothing,
                                           Optional ByVal userDataFolder As String = Nothing) As Task(Of CoreWebView2Environment)
            ' The browser executable folder is ignored here; the real CreateAsync uses it to find
            ' the WebView2 runtime it starts.
            If Not String.IsNullOrEmpty(userDataFolder) Then Directory.CreateDirectory(userDataFolder)
            Return Task.FromResult(New CoreWebView2Environment)
        End Function

    End Class

    Public Class CoreWebView2NavigationCompletedEventArgs
        Inherits EventArgs

        Public ReadOnly Property IsSuccess As Boolean
        Public ReadOnly Property HttpStatusCode As Integer

        Friend Sub New(ByVal success As Boolean, ByVal status As Integer)
            IsSuccess = success
            HttpStatusCode = status
        End Sub
    End Class

    Public Class CoreWebView2
        Private Const Margin As Integer = 8
        Private ReadOnly Browser As WinForms.WebView2
        Private Page_Text As String = ""

        Friend Sub New(ByVal owner As WinForms.WebView2)
            Browser = owner
        End Sub

        ''' <summary>
        ''' Downloads the page in the background and raises NavigationCompleted on the control's
        ''' thread, as the browser does.
        ''' </summary>
        Public Sub Navigate(ByVal uri As String)
            Task.Run(Function() Download(uri)).ContinueWith(
                Sub(t) Browser.BeginInvoke(New Action(Sub() Browser.Raise_NavigationCompleted(t.Result))))
        End Sub

        Private Function Download(ByVal uri As String) As CoreWebView2NavigationCompletedEventArgs
            Try
                Using response As HttpWebResponse = CType(WebRequest.Create(uri).GetResponse(), HttpWebResponse)
                    ' UTF-8 unless the server names another charset.
                    Dim charset As Match = Regex.Match(response.ContentType, "charset=[""']?([\w-]+)", RegexOptions.IgnoreCase)
                    Dim encoding As Text.Encoding = If(charset.Success, Text.Encoding.GetEncoding(charset.Groups(1).Value), Text.Encoding.UTF8)
                    Using reader As New StreamReader(response.GetResponseStream(), encoding)
                        Page_Text = Html_To_Text(reader.ReadToEnd())
                    End Using
                    Return New CoreWebView2NavigationCompletedEventArgs(True, CInt(response.StatusCode))
                End Using
            Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                Return New CoreWebView2NavigationCompletedEventArgs(False, CInt(CType(ex.Response, HttpWebResponse).StatusCode))
            Catch ex As Exception
                ' Any other failure, a malformed address included, ends as a failed navigation
                ' with status 0, whereas the real Navigate throws ArgumentException for an invalid
                ' URI.
                Return New CoreWebView2NavigationCompletedEventArgs(False, 0)
            End Try
        End Function

        ''' <summary>Block ends become line breaks; scripts, styles, comments and other tags go.</summary>
        Private Shared Function Html_To_Text(ByVal html As String) As String
            Dim text As String = Regex.Replace(html, "<(script|style)\b.*?</\1\s*>|<!--.*?-->", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            text = Regex.Replace(text, "<br\b[^>]*>|</(p|div|h[1-6]|li|tr|title)\s*>", vbLf, RegexOptions.IgnoreCase)
            text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", ""))
            Dim lines = text.Split(CChar(vbLf)).Select(Function(line) Regex.Replace(line, "\s+", " ").Trim())
            Return String.Join(vbLf, lines.Where(Function(line) line <> ""))
        End Function

        Friend Function Text_Height() As Integer
            Using g As Graphics = Browser.CreateGraphics()
                Return CInt(Math.Ceiling(g.MeasureString(Page_Text, Browser.Font, Browser.Width - 2 * Margin).Height)) + 2 * Margin
            End Using
        End Function

        ''' <summary>
        ''' The image is drawn and written before a completed task is returned; the real method
        ''' captures the rendered viewport and completes later.
        ''' </summary>
        Public Function CapturePreviewAsync(ByVal imageFormat As CoreWebView2CapturePreviewImageFormat, ByVal imageStream As Stream) As Task
            Using page As New Bitmap(Browser.Width, Browser.Height)
                Using g As Graphics = Graphics.FromImage(page)
                    g.Clear(Color.White)
                    g.DrawString(Page_Text, Browser.Font, Brushes.Black, New RectangleF(Margin, Margin, Browser.Width - 2 * Margin, Browser.Height - 2 * Margin))
                End Using
                page.Save(imageStream, If(imageFormat = CoreWebView2CapturePreviewImageFormat.Png, Imaging.ImageFormat.Png, Imaging.ImageFormat.Jpeg))
            End Using
            Return Task.FromResult(0)
        End Function

    End Class

End Namespace
