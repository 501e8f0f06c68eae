' Stand-in for the Windows Script Host's "WScript.Shell" COM object, which Mono does not have:
' CreateObject("WScript.Shell") finds this class by its ProgId. Only the members that
' modSendTo関係.SendTo_Check calls; a shortcut file here holds just its target's path.
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class WshShell

    Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
        Return New WshShortcut(PathLink)
    End Function

End Class

Public Class WshShortcut
    Private ReadOnly Link_Path As String

    ''' <summary>The target saved in the shortcut file, or "" when there is no file yet.</summary>
    Public Property TargetPath As String = ""

    Friend Sub New(ByVal PathLink As String)
        Link_Path = PathLink
        If IO.File.Exists(Link_Path) Then TargetPath = IO.File.ReadAllText(Link_Path)
    End Sub

    Public Sub Save()
        IO.File.WriteAllText(Link_Path, TargetPath)
    End Sub

End Class
