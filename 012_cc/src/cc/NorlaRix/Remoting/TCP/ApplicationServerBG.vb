Imports System.Threading
Imports cc.NorlaRix.Threading
Imports System.ComponentModel
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Controls
Imports cc.NorlaRix.Class

Namespace cc.NorlaRix.Remoting.TCP

	Friend Class ApplicationServerBG
		Implements IBackGroundWork

		Private ReadOnly Server As ApplicationServer

		Friend Action As ApplicationServerBGActions


		Public Sub New(ByVal Server As ApplicationServer)

			Me.Server = Server

		End Sub

		Public Sub [Start]() Implements IBackGroundWork.Start

			Select Case Action

				Case ApplicationServerBGActions.Watcher
                    Server.Log("In Watcher", Now.ToString)

                    Dim WatcherSleep As Integer = server.TimerFireSeconds
                    If WatcherSleep = 0 Then WatcherSleep = 6
                    server.Log("SleepTime", WatcherSleep)
                    Dim CheckingInterval As Integer = server.TimeOutUserHoldSecs
                    If CheckingInterval = 0 Then CheckingInterval = 30

					Dim ElapsedSeconds As Integer

					Do Until IsQuit
                        Thread.Sleep(WatcherSleep * 1000)
						ElapsedSeconds += WatcherSleep

                        If ElapsedSeconds >= CheckingInterval Then

                            If server.Identities.Count Then
                                Dim BG As New ApplicationServerBG(Server) With {
                                    .Action = ApplicationServerBGActions.CleanUsers
                                }
                                server.BackgroundMaster.Add(BG, ThreadPriority.BelowNormal)
                            Else
                                If server.IsLogging Then

                                End If
                            End If

                            ElapsedSeconds = 0

                        End If

                        server.DoTimerTick()

                    Loop

                Case ApplicationServerBGActions.CleanUsers
                    Dim TimeOut As Integer = server.TimeOutUserHoldSecs
                    If TimeOut = 0 Then TimeOut = 30
                    Dim LostDate As Date = Now.AddSeconds(-TimeOut)
                    Dim WasRemoved As Boolean
                    Do
                        WasRemoved = False
                        For Each Identity As Identity In server.Identities
                            If Identity.RefreshTime < LostDate Then
                                server.Log("Hold out", Identity.Text)
                                server.Identities.Remove(Identity)
                                WasRemoved = True
                                Exit For
                            End If
                        Next
                    Loop Until Not WasRemoved
                Case ApplicationServerBGActions.CleanMessages
                    server.Identities.ClearMessages(server.TimeOutMessageMins)
			End Select

		End Sub

		Public Event DoState As IBackGroundWork.DoStateEventHandler Implements IBackGroundWork.DoState
		Private IsQuit As Boolean
		Public Function Quit() As Boolean Implements IBackGroundWork.Quit
            Server.Log("BG.Quit", Action.ToString)
			IsQuit = True


        End Function

	End Class

    <Serializable()>
    Public Class BroadcastEventArgs
        Inherits MarshalByRefObject
        Implements IBroadcastEventArgs

        Private mEventId As BroadcastEventIds

        Private mSerializedClass As Byte()
        <NonSerialized()>
        Private mSerializer As Serializer
        Private mClass As Object
        Private mTag As Object

        Public Sub New(ByVal ClassInstance As Object)
            mSerializedClass = Serializer.Serialize(ClassInstance)

        End Sub

        Public Sub New(ByVal EventId As BroadcastEventIds, ByVal ClassInstance As Object)
            mEventId = EventId
            mSerializedClass = Serializer.Serialize(ClassInstance)

        End Sub

        Public ReadOnly Property EventId() As BroadcastEventIds Implements IBroadcastEventArgs.EventId
            Get
                Return mEventId
            End Get
        End Property

        Public ReadOnly Property SerializedClass() As Byte() Implements IBroadcastEventArgs.SerializedClass
            Get
                Return mSerializedClass
            End Get
        End Property

        Private ReadOnly Property Serializer() As Serializer
            Get
                If mSerializer Is Nothing Then mSerializer = New [Class].Serializer
                Return mSerializer
            End Get

        End Property

        Public ReadOnly Property [Class]() As Object Implements IBroadcastEventArgs.Class
            Get
                If Not SerializedClass Is Nothing Then
                    mClass = Serializer.Deserialize(SerializedClass)
                End If
                Return mClass

            End Get
        End Property

        Public Property Tag() As Object Implements IBroadcastEventArgs.Tag
            Get
                Return mTag
            End Get
            Set(ByVal value As Object)
                mTag = value
            End Set
        End Property

    End Class
End Namespace
