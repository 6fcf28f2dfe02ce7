Imports System.Runtime.InteropServices

''' <summary>
''' Locks the Windows workstation through LockWorkStation.
''' </summary>
Public Class LockWorkstation
    <DllImport("user32.dll", EntryPoint:="LockWorkStation")>
    Private Shared Function LockWorkStationApi() As Boolean
    End Function

    Public Shared Sub StartLockWorkStation()
        LockWorkStationApi()
    End Sub
End Class
