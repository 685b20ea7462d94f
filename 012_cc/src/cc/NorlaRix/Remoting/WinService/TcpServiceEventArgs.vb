' Carries a service's controller and its machine name to ServiceStatusChanged handlers; the
' machine name is read once, at construction.
Imports System.ServiceProcess
Namespace cc.NorlaRix.Remoting.WinService
	Public Class ServiceEventArgs
#Region " Ctor  "
		' Declarations
		Public ReadOnly Service As ServiceController
		Public ReadOnly MachineName As String

		Public Sub New(ByVal Service As ServiceController)

			Me.Service = Service
			Me.MachineName = Service.MachineName

		End Sub
#End Region

#Region " Service status "
		Public ReadOnly Property IsRunning() As Boolean
			Get
				Return (Status = ServiceControllerStatus.Running)
			End Get
		End Property

		Public ReadOnly Property Status() As System.ServiceProcess.ServiceControllerStatus
			Get
				Try
					' Reads the controller's cached status without Refresh, so it reflects the
					' last refresh done by whoever raised the event.
					Return Service.Status
				Catch ex As Exception
				End Try
			End Get
		End Property
#End Region

	End Class

End Namespace
