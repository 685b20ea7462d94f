' Event arguments carrying a TcpSettings object with its server name and port; the test variant
' adds a connection state.
Option Explicit On
Option Strict On

Namespace cc.NorlaRix.Remoting.TCP
Public Class TcpSettingsEventArgs : Inherits EventArgs

	Public ReadOnly Settings As TcpSettings
	Public ReadOnly ServerName As String
	Public ReadOnly PortNumber As Integer

	Sub New(ByVal Settings As TcpSettings)
		Me.Settings = Settings

		' These values are read once here, so they stay fixed after construction.
		ServerName = Settings.ServerName
		PortNumber = Settings.PortNumber
	End Sub
End Class

Public Class TcpSettingsTestEventArgs : Inherits TcpSettingsEventArgs

	Public ReadOnly TestResult As TcpConnectionStates

	Sub New(ByVal Settings As TcpSettings, ByVal TestResult As TcpConnectionStates)
		MyBase.New(Settings)
		Me.TestResult = TestResult
	End Sub
End Class
End Namespace
