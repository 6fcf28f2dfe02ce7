Imports System.Runtime.InteropServices

''' <summary>
''' Sends Windows into hibernation through SetSuspendState.
''' </summary>
Public Class Suspend
    <DllImport("powrprof.dll")>
    Private Shared Function SetSuspendState(hibernate As Boolean, forceCritical As Boolean, disableWakeEvent As Boolean) As Boolean
    End Function

    Public Shared Sub Hibernate(force As Boolean)
        ' True as the first argument asks for hibernation rather than standby; force passes
        ' through as forceCritical, and wake events stay enabled.
        SetSuspendState(True, force, False)
    End Sub
End Class
