' Declares the Win32 entry points the program calls directly: byte-size formatting from shlwapi,
' INI profile reading and writing from kernel32, and window-style reading and setting from user32,
' plus the extended-style constants passed to them. The constructor is private and every member is
' shared, so the class cannot be created from outside.
Imports System.Runtime.InteropServices
#Disable Warning CA1401
Friend NotInheritable Class NativeMethods
    Public Const GWL_EXSTYLE As Integer = (-20)
    Public Const WS_EX_RIGHT As Integer = &H1000&
    Public Const WS_EX_RTLREADING As Integer = &H2000&

    Private Sub New()
    End Sub

    Friend Declare Unicode Function StrFormatByteSize Lib "shlwapi.dll" (
                    ByVal qdw As Long, <MarshalAs(UnmanagedType.LPWStr)> ByVal pszBuf As System.Text.StringBuilder, ByVal cchBuf As Integer) As <MarshalAs(UnmanagedType.SysInt)> IntPtr

    Friend Declare Unicode Function WritePrivateProfileString Lib "kernel32.dll" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Boolean 'iniファイル
    ''' <summary>
    ''' lpReturnedString is a String used as the output buffer. The caller must pre-size it, and
    ''' nSize must not exceed its length. The return value is the number of characters copied.
    ''' </summary>
    Friend Declare Unicode Function GetPrivateProfileString Lib "kernel32.dll" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32 'iniファイル


    <DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Friend Shared Function SetWindowLong(
                    ByVal hWnd As IntPtr, <MarshalAs(UnmanagedType.I4)> ByVal nIndex As Integer, ByVal dwNewLong As IntPtr) As Integer
    End Function

    Friend Declare Function GetWindowLong Lib "user32.dll" (
                    ByVal hWnd As IntPtr, <MarshalAs(UnmanagedType.I4)> ByVal nIndex As Integer) As Integer


End Class
#Enable Warning CA1401
