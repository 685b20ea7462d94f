' Relays messages from the held broadcaster to local subscribers. A handler on its MessageArrived
' event filters each message and re-raises it as MessageArrivedLocally. A system message whose
' MessageId matches the previous system message's id is dropped. Otherwise a message passes when
' no destination list is given, the list is empty, or the list contains this Identity's name.
' Exceptions are logged and swallowed.
Namespace cc.NorlaRix.Remoting.TCP
''' <summary>
''' A MarshalByRefObject that receives messages from a Broadcaster and fires its own Event
''' </summary>
Public Class BroadcastEventWrapper
    Inherits MarshalByRefObject

    Public Event MessageArrivedLocally(ByVal e As IBroadcastEventArgs)
    ''' <summary>
    ''' Declared WithEvents, so the assignment in the constructor attaches bCaster_MessageArrived to
    ''' the broadcaster's event.
    ''' </summary>
    Public WithEvents bCaster As IBroadcaster
    Private Identity As Identity
    ''' <summary>
    ''' Holds only the latest system message id, so only back-to-back repeats are suppressed: ids A,
    ''' A, B, A raise A, B, A.
    ''' </summary>
    Private LastMessageId As Guid
    Private LogFile As Data.LogFile

    Public Sub New(ByVal Broadcaster As IBroadcaster, ByVal Identity As Identity)
        MyBase.New()

        Me.Identity = Identity
        bCaster = Broadcaster


    End Sub

    Public Sub bCaster_MessageArrived(ByVal e As IBroadcastEventArgs, ByVal Destinations As Identities) Handles bCaster.MessageArrived
        Try
            Log("BC Message arrived")
            If Not e.Class Is Nothing Then
                Log("Testing Message type")
                If TypeOf (e.Class) Is BroadcastSystemArgs Then
                    Log("Type is BC System Args")

                    Dim sysArgs As BroadcastSystemArgs = CType(e.Class, BroadcastSystemArgs)

                    If sysArgs.MessageId = LastMessageId Then
                        'only raise the Message once
                        Exit Sub
                    Else
                        LastMessageId = sysArgs.MessageId
                    End If
                End If
            Else
                Log("e.Class is nothing")

            End If

            If Destinations Is Nothing Then
                Log("Message Arrivce - Identitys is nohting")
                RaiseEvent MessageArrivedLocally(e)
                Log("After Event")
            ElseIf Destinations.Count = 0 Then
                Log("Message Arrivce - Identitys.Count = 0")
                RaiseEvent MessageArrivedLocally(e)
                Log("After Event")
            Else
                Log("Test if Identity is contained")
                If Destinations.Contains(Me.Identity.Name) Then
                    Log("Identity found")
                    RaiseEvent MessageArrivedLocally(e)
                    Log("After Event")
                End If
            End If

        Catch ex As Exception
            Log("Ex: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returning Nothing gives an unlimited lease, so the remoted wrapper is not collected while
    ''' the broadcaster still calls it.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Private Sub Log(ByVal Text As String)
        ' The log file is looked up again on each call until the application supplies one. Until
        ' then, messages are silently skipped.
        If LogFile Is Nothing Then LogFile = cc.NorlaRix.Application.LogFile
        If Not LogFile Is Nothing Then LogFile.Log(Text)
    End Sub

End Class
End Namespace
