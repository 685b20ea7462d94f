''' <summary>
''' Contract for controlling a service where StartService and StopService each return a
''' ServiceStates value, ServiceStatus exposes one, and two events report state changes.
''' </summary>
Public Interface IServiceEditor
    ReadOnly Property ServiceStatus() As ServiceStates
    Event StateChanging(ByVal Sender As Object, ByVal e As ServiceEditor.ServiceEditorBeforeArgs)
    Event StateChanged(ByVal Sender As Object, ByVal e As ServiceEditor.ServiceEditorArgs)
    Function StartService() As ServiceStates
    Function StopService() As ServiceStates
End Interface
