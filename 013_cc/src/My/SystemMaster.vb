Namespace My
    ''' <summary>
    ''' The application's system events; [Do].Msg raises its message events.
    ''' </summary>
    Public Module SystemMaster

        Public ReadOnly Events As New NorlaRix.SystemEvents

    End Module
End Namespace
