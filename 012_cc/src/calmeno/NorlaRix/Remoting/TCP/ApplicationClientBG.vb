' Performs one background job for an ApplicationClient, chosen by Action, which must be set before
' the instance is handed to Client.BackgroundMaster. In Watcher mode it loops, sleeping
' TimerFireSeconds per tick and adding that to two counters. When a counter reaches its threshold,
' it queues a fresh instance set to GetData or RefreshConnection at below-normal priority and
' resets that counter to zero. GetData and RefreshConnection run once and log any exception
' instead of letting it escape. Quit sets a flag that only the watcher loop reads, after each
' sleep.
#Region "Imports"
Imports cc.NorlaRix.Threading
#End Region

Namespace cc.NorlaRix.Remoting.TCP
Friend Class ApplicationClientBG
    Implements IBackGroundWork
#Region "Declares"
    ''' <summary>
    ''' Every instance the watcher spawns gets this same client, so all jobs act on one shared
    ''' client state.
    ''' </summary>
    Private ReadOnly Client As ApplicationClient
    Friend Action As ApplicationClientBGActions
#End Region
    Sub New(ByVal Client As ApplicationClient)
        Me.Client = Client
    End Sub

    Public Sub Start() Implements IBackGroundWork.Start
        Dim UserText = Client.UserText
        Select Case Action

            Case ApplicationClientBGActions.Watcher
                Client.Log("In Watcher", UserText)
                Dim TimerFireSeconds As Integer = Client.TimerFireSeconds
                ' Zero means unset, so fallbacks apply: tick 6 s, data 7 s, hold 10 s. With these
                ' values Sum goes 6, then 12 (at least 7, so GetData is queued and Sum resets), so
                ' data is fetched every 12 s. SumHold likewise reaches 12 (at least 10), so the
                ' hold also fires every 12 s, because resetting to 0 drops the overshoot.
                If TimerFireSeconds = 0 Then TimerFireSeconds = 6
                Dim TimeGetDataSeconds As Integer = Client.TimeGetDataSeconds
                If TimeGetDataSeconds = 0 Then TimeGetDataSeconds = 7
                Dim TimeOutUserHoldSecs As Integer = Client.TimeOutUserHoldSecs
                If TimeOutUserHoldSecs = 0 Then TimeOutUserHoldSecs = 10
                Dim Sum, SumHold As Integer, I As Long
                While Not IsQuit

                    ' Quit only takes effect after the current sleep ends, so stopping can lag by
                    ' up to one tick.
                    System.Threading.Thread.Sleep(TimerFireSeconds * 1000)
                    I += 1
                    If I Mod 10 = 0 Then Client.Log("ApplicationClient.Watcher." & Now.ToString, Client.UserText)
                    Sum += TimerFireSeconds
                    If Sum >= TimeGetDataSeconds Then
                        Dim BW = New ApplicationClientBG(Client)
                        BW.Action = ApplicationClientBGActions.GetData
                        Client.BackgroundMaster.Add(BW, System.Threading.ThreadPriority.BelowNormal)
                        Sum = 0
                    End If
                    SumHold += TimerFireSeconds
                    If SumHold >= TimeOutUserHoldSecs Then
                        If I Mod 10 = 0 Then Client.Log("ApplicationClient.Watcher.RefreshConnection.Call", Client.UserText)
                        Dim BW = New ApplicationClientBG(Client)
                        BW.Action = ApplicationClientBGActions.RefreshConnection
                        Client.BackgroundMaster.Add(BW, System.Threading.ThreadPriority.BelowNormal)
                        SumHold = 0
                    End If

                End While
            Case ApplicationClientBGActions.GetData
                Try
                    Client.GetDatas()
                Catch ex As Exception
                    Client.Log("BW.GetData.Error: " & ex.ToString, UserText)
                End Try
            Case ApplicationClientBGActions.RefreshConnection
                Try
                    ' If connected, send a hold to keep the session alive. If the base link is up
                    ' but the client is neither logged in nor deliberately logged out, log in
                    ' again. Otherwise just log the state flags.
                    If Client.IsConnected Then
                        Client.Server.Hold(Client.UserName)
                    ElseIf Client.IsBaseConnected AndAlso Not Client.IsLoggedIn AndAlso Not Client.IsloggedOut Then
                        Client.Log("BW.AutoLogin", UserText)
                        Client.Login()
                    Else
                        Client.Log("BW.RefreshConnection.NotConnected", UserText)
                        Client.Log("BW.RefreshConnection.IsBaseConnected", Client.IsBaseConnected.ToString)
                        Client.Log("BW.RefreshConnection.IsLoggedIn", Client.IsLoggedIn.ToString)
                        Client.Log("BW.RefreshConnection.IsloggedOut", Client.IsloggedOut.ToString)
                    End If
                Catch ex As Exception
                    Client.Log("BW.RefreshConnection.Error: " & ex.ToString, UserText)
                End Try

        End Select
    End Sub
#Region "Event DoState"
    Public Shadows Event DoState As IBackGroundWork.DoStateEventHandler Implements IBackGroundWork.DoState
#End Region

    Private IsQuit As Boolean
    Public Function Quit() As Boolean Implements IBackGroundWork.Quit
        Client.Log("BG.Quit", Me.Action.ToString)
        IsQuit = True
    End Function
End Class
End Namespace
