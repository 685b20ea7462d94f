Namespace cc.NorlaRix.Remoting.TCP
''' <summary>
''' The server that receives messages from a remote object and calls the client delegates running on this server
''' </summary>
Public Class Broadcaster
    Inherits MarshalByRefObject
    Implements IBroadcaster

    Public LogFile As Data.LogFile
    ''' <summary>
    ''' Send a message to all listener/client.
    ''' </summary>
    ''' <history>
    ''' 12.01.05    Created
    ''' </history>
    Public Sub SendBroadcastMessage(ByVal e As IBroadcastEventArgs) Implements IBroadcaster.SendBroadcastMessage
        SaveInvokeEvent(e, Nothing)
    End Sub

    ''' <summary>
    ''' Send a message to all listener/client wich are listed in the Destination collection
    ''' </summary>
    ''' <history>
    ''' 19.01.05    Created
    ''' </history>
    Public Sub SendBroadcastMessage(ByVal e As IBroadcastEventArgs, ByVal Destinations As Identities) Implements IBroadcaster.SendBroadcastMessage
        SaveInvokeEvent(e, Destinations)
    End Sub

    ''' <summary>
    ''' Each listener is called separately so that one failing listener cannot stop delivery to the
    ''' others. A listener that throws is removed from MessageArrived and gets no further messages.
    ''' </summary>
    Private Sub SaveInvokeEvent(ByVal e As IBroadcastEventArgs, ByVal Destinations As Identities)
        Log("SaveInovke")
        If Not MessageArrivedEvent Is Nothing Then
            Log("Not Nothing")
            Dim d As [Delegate]
            Dim MesAH As MessageArrivedHandler
            Dim cnt As Int64
            ' The invocation list is copied before the loop starts, so removing a delegate in the
            ' Catch block does not disturb this loop.
            For Each d In MessageArrivedEvent.GetInvocationList
                cnt += 1

                Log("Count: " & cnt.ToString)

                Log("Delegate")

                Try
                    MesAH = CType(d, MessageArrivedHandler)
                    Log("MesAH ok")

                    MesAH.Invoke(e, Destinations)

                    Log("MesAH Check Id")
                    ' System events reach the same listener a second time. The receiving wrapper
                    ' skips a repeat with the same MessageId.
                    If e.EventId = BroadcastEventIds.System Then
                        Log("EventId 1")
                        MesAH.Invoke(e, Destinations)
                    End If

                    Log("MesAH raised")
                Catch ex As Exception
                    RemoveHandler MessageArrived, CType(d, MessageArrivedHandler)
                    Log("MesAH EX: " & ex.Message)
                End Try

            Next
        End If
    End Sub

    ''' <summary>
    ''' Returning Nothing gives an unlimited lease, so clients keep this object for as long as they
    ''' hold it.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Event MessageArrived As MessageArrivedHandler Implements IBroadcaster.MessageArrived

    ''' <summary>
    ''' The log file is looked up on the first call. If none is set, the text is dropped and the
    ''' lookup is tried again on the next call.
    ''' </summary>
    Private Sub Log(ByVal Text As String)
        If LogFile Is Nothing Then LogFile = cc.NorlaRix.Application.LogFile
        If Not LogFile Is Nothing Then LogFile.Log(Text)
    End Sub

End Class
End Namespace
