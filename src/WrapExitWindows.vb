Imports System.Runtime.InteropServices

''' <summary>
''' Logs off, restarts or powers off Windows through ExitWindowsEx.
''' </summary>
Public Class WrapExitWindows
    ' ExitWindowsEx's flags.
    Public Enum Action
        LogOff = &H0
        Restart = &H2
        PowerOff = &H8
    End Enum

    Private Const EWX_FORCE As Integer = &H4
    Private Const TOKEN_ADJUST_PRIVILEGES As Integer = &H20
    Private Const TOKEN_QUERY As Integer = &H8
    Private Const SE_PRIVILEGE_ENABLED As Integer = &H2

    ''' <summary>
    ''' Pack:=1 puts Luid right after the 4-byte count, at offset 4 as in a native one-entry
    ''' TOKEN_PRIVILEGES; default sequential layout would pad the Long to offset 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TokenPrivileges
        Public PrivilegeCount As Integer
        Public Luid As Long
        Public Attributes As Integer
    End Structure

    <DllImport("advapi32.dll")>
    Private Shared Function OpenProcessToken(processHandle As IntPtr, desiredAccess As Integer, ByRef tokenHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function LookupPrivilegeValue(systemName As String, name As String, ByRef luid As Long) As Boolean
    End Function

    <DllImport("advapi32.dll")>
    Private Shared Function AdjustTokenPrivileges(tokenHandle As IntPtr, disableAll As Boolean, ByRef newState As TokenPrivileges, bufferLength As Integer, previousState As IntPtr, returnLength As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ExitWindowsEx(flags As Integer, reason As Integer) As Boolean
    End Function

    Public Shared Sub ExitWindows(how As Action, force As Boolean)
        ' Action values are the ExitWindowsEx flags themselves, so the enum converts directly;
        ' force adds EWX_FORCE, e.g. PowerOff 0x8 Or 0x4 gives 0xC.
        Dim flags As Integer = how
        If force Then flags = flags Or EWX_FORCE
        ' Restart and power-off need the shutdown privilege enabled in the process token.
        Dim token As IntPtr
        ' A single entry, marked enabled; its Luid is filled in by the lookup two lines below.
        Dim tp As New TokenPrivileges With {.PrivilegeCount = 1, .Attributes = SE_PRIVILEGE_ENABLED}
        ' The token is opened with adjust and query rights so the shutdown privilege's LUID can
        ' then be applied to it.
        OpenProcessToken(Process.GetCurrentProcess.Handle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, token)
        LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", tp.Luid)
        ' disableAll False applies tp's one entry; a zero buffer length and null pointers mean the
        ' previous state is not returned. This runs for every action, LogOff included, before
        ' ExitWindowsEx.
        AdjustTokenPrivileges(token, False, tp, 0, IntPtr.Zero, IntPtr.Zero)
        ExitWindowsEx(flags, 0)
    End Sub
End Class
