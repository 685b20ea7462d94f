''' <summary>
''' Status values returned by and exposed through the IServiceEditor members.
''' </summary>
Public Enum ServiceStates
    Empty
    Stopped
    Running
    ErrorOccured
End Enum
