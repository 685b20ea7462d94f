' Declares a service control contract whose start and stop calls return the resulting
' ServiceStates value, with Empty as the zero default.
Namespace cc.NorlaRix.Remoting.WinService
    Public Interface IServiceEditor
        ReadOnly Property ServiceStatus() As ServiceStates
        Function StartService() As ServiceStates
        Function StopService() As ServiceStates

        Event ServiceStatusChanged(ByVal sender As Object, ByVal e As ServiceEventArgs)
    End Interface

    Public Enum ServiceStates
        Empty
        Stopped
        Running
        ErrorOccured
    End Enum
End Namespace
