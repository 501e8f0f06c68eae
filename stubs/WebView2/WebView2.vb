' Stand-in for the WebView2 control of the Microsoft.Web.WebView2 package (which needs the Edge
' runtime and WebView2Loader.dll). Only the members that frmMain calls. It does not render HTML:
' the page is its text, laid out black on white at the control's width.
Imports Microsoft.Web.WebView2.Core

Namespace Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits Control

        Public Event NavigationCompleted As EventHandler(Of CoreWebView2NavigationCompletedEventArgs)

        Public ReadOnly Property CoreWebView2 As CoreWebView2

        ''' <summary>Like the browser, needs the control's window, for its events.</summary>
        Public Function EnsureCoreWebView2Async(Optional ByVal environment As CoreWebView2Environment = Nothing) As Task
            If Not IsHandleCreated Then CreateHandle()
            If _CoreWebView2 Is Nothing Then _CoreWebView2 = New CoreWebView2(Me)
            Return Task.FromResult(0)
        End Function

        ''' <summary>
        ''' Knows one script, the page height (document.documentElement.scrollHeight): the height of
        ''' the page's text at the control's width. Any other script gives "null".
        ''' </summary>
        Public Function ExecuteScriptAsync(ByVal javaScript As String) As Task(Of String)
            If javaScript.Contains("scrollHeight") Then Return Task.FromResult(CoreWebView2.Text_Height().ToString)
            Return Task.FromResult("null")
        End Function

        Friend Sub Raise_NavigationCompleted(ByVal e As CoreWebView2NavigationCompletedEventArgs)
            RaiseEvent NavigationCompleted(Me, e)
        End Sub

    End Class

End Namespace
