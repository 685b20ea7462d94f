''' <summary>
''' Contract for work that receives start arguments in OnStart and is halted through OnStop.
''' </summary>
Public Interface IServiceClass
    Sub OnStart(ByVal args() As String)
    Sub OnStop()
End Interface
