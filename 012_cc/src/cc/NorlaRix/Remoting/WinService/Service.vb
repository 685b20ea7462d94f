' Wraps one Windows service's controller so callers can read its status, start or stop it, and be
' told when its status changes. The constructor builds the controller and a BackGroundMaster
' driven by a one-second BackGroundTimer. Each StateChanged from that master refreshes the
' controller and raises ServiceStatusChanged only when the status differs from the last one seen.
' Start and Stop block until the target status is reached or a 12-second wait ends.
Imports System.ServiceProcess
Imports cc.NorlaRix.Threading

Namespace cc.NorlaRix.Remoting.WinService

    Public Class Service

        Private WithEvents mService As ServiceController

        Public Sub New(ByVal ServiceName As String)

            mService = New ServiceController(ServiceName)

            'How often the Windows Service status should be checked for changes
            Dim BGTimer As New BackGroundTimer(1000)     'Checking every second
            BGMaster = New BackGroundMaster(BGTimer)

        End Sub

        Public ReadOnly Property Service() As ServiceController
            Get
                Return mService
            End Get
        End Property
#Region " Service status "

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return (Status = ServiceControllerStatus.Running)
            End Get
        End Property

        Public ReadOnly Property Status() As System.ServiceProcess.ServiceControllerStatus
            Get
                ' Refresh is needed because ServiceController caches Status; without it, IsRunning
                ' would report the state from the previous refresh.
                Try
                    Service.Refresh()
                    Return Service.Status
                Catch ex As Exception
                    Log("0" & ex.Message)
                End Try

            End Get
        End Property

        Public Sub Start()
            If mService Is Nothing Then Return

            Try
                If mService.Status <> ServiceControllerStatus.Running Then

                    mService.Start()
                    ' WaitForStatus throws a timeout exception if Running is not reached within 12
                    ' seconds. The Catch below only logs it, so callers get no error and must
                    ' check Status themselves.
                    mService.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(0, 0, 12))

                End If
            Catch ex As Exception

                Log("1" & ex.Message)

            End Try

        End Sub

        Public Sub [Stop]()
            If mService Is Nothing Then Return

            Try
                If mService.Status <> ServiceControllerStatus.Stopped Then

                    mService.Stop()
                    mService.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 12))

                End If
            Catch ex As Exception
                Log("2" & ex.Message)
            End Try

        End Sub

        Private WithEvents BGMaster As BackGroundMaster

        Public Event ServiceStatusChanged(ByVal sender As Object, ByVal e As ServiceEventArgs)

        Private LastState As ServiceStates
        Private IsLogging As Boolean

        Private Sub BGMaster_StateChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Threading.BackGroundJobEventArgs) Handles BGMaster.StateChanged

            Try

                Service.Refresh()
                Dim Current As ServiceControllerStatus = Service.Status()
                ' The cast maps the controller's status onto ServiceStates by numeric value.
                ' Comparing it with LastState means that ticks with an unchanged status raise
                ' nothing, and the event fires once per transition.
                Dim State As ServiceStates = CType(Current, ServiceStates)
                Log(Current.ToString & " = " & Now.ToString)
                If State <> LastState Then
                    LastState = State
                    ' The handler receives the same controller that was just refreshed, so its
                    ' Status in the event args is current.
                    RaiseEvent ServiceStatusChanged(Me, New ServiceEventArgs(Service))
                End If
            Catch ex As Exception
                Log("3" & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Messages reach Application.LogFile only while IsLogging is True; otherwise they are
        ''' dropped.
        ''' </summary>
        Private Sub Log(ByVal Text As String)
            If IsLogging Then
                Application.LogFile.Log(Text)
            End If
        End Sub
#End Region
    End Class
End Namespace
