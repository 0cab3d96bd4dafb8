' Stand-in for the Windows service manager (System.ServiceProcess.ServiceController), which these
' machines lack; Mono's own throws NotImplementedException. Only what admin.aspx calls. It knows the
' services named in the setting WGR_SERVICES (comma-separated; run.sh sets it), each Stopped at first;
' Start and Stop change a service's status for the life of the site process.
Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Class ServiceController
        Private Shared ReadOnly States As New Dictionary(Of String, ServiceControllerStatus)(StringComparer.OrdinalIgnoreCase)

        Shared Sub New()
            For Each name As String In If(Environment.GetEnvironmentVariable("WGR_SERVICES"), "").Split(","c)
                If name.Trim() <> "" Then States(name.Trim()) = ServiceControllerStatus.Stopped
            Next
        End Sub

        Public Sub New(ByVal name As String)
            ServiceName = name
        End Sub

        Public ReadOnly Property ServiceName As String

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                SyncLock States
                    Return States(ServiceName)
                End SyncLock
            End Get
        End Property

        Public Shared Function GetServices() As ServiceController()
            SyncLock States
                Return States.Keys.Select(Function(name) New ServiceController(name)).ToArray()
            End SyncLock
        End Function

        Public Sub Start()
            SyncLock States
                States(ServiceName) = ServiceControllerStatus.Running
            End SyncLock
        End Sub

        Public Sub [Stop]()
            SyncLock States
                States(ServiceName) = ServiceControllerStatus.Stopped
            End SyncLock
        End Sub
    End Class
End Namespace
