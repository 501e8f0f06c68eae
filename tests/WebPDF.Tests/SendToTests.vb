Imports System.IO

Public Class SendToTests
    Inherits TestBase

    ''' <summary>On Mono the Send To folder is "", so the shortcut lands in the working folder.</summary>
    <Fact>
    Public Sub Button9_Creates_The_Shortcut_Then_Deletes_It()
        Dim link As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.SendTo), "WebPDF.lnk")
        ' A shortcut left over from an earlier run would make the first click delete it instead of
        ' creating it.
        If File.Exists(link) Then File.Delete(link)
        Dim colors As New List(Of Color)
        Dim target As String = ""
        Run_UI(Sub()
                   With Forms.frmMain
                       ' With no files, Load converts nothing and only shows the form.
                       .CommandLine_Files = {}
                       .Show()
                       colors.Add(.Button9.BackColor)
                       .Button9.PerformClick()
                       colors.Add(.Button9.BackColor)
                       target = File.ReadAllText(link)
                       .Button9.PerformClick()
                       colors.Add(.Button9.BackColor)
                       .Close()
                   End With
               End Sub)
        ' Honeydew while the shortcut is missing, MistyRose once it exists, then Honeydew again
        ' after the second click deletes it.
        Assert.Equal({Color.Honeydew, Color.MistyRose, Color.Honeydew}, colors)
        ' The shortcut points at the program's own assembly.
        Assert.Equal(GetType(frmMain).Assembly.Location, target)
        Assert.False(File.Exists(link))
    End Sub
End Class
