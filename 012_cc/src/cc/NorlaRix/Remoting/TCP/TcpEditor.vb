' A user control for editing the server name and port of a TcpSettings object, with a ping test
' and a shortcut to the Windows services console. SetData loads settings into the text boxes, and
' GetData writes them back into an object the caller supplies. Edits raise TcpChanged and
' AfterValueChange with a freshly built TcpSettings. Fill must run before text changes are acted
' on. Server mode locks the name field to the local computer name and keeps GetData from writing
' it back.
Option Explicit On
Imports System.ServiceProcess
Imports cc.NorlaRix.Remoting

Namespace cc.NorlaRix.Remoting.TCP
Public Class TcpEditor

	''' <summary>
	''' Stays False until Fill runs, and until then the text-change handler does nothing.
	''' </summary>
	Private IsFilled As Boolean
	Dim Settings As TcpSettings
	''' <summary>
	''' OnSetData is True only while SetData runs, so text changes caused by loading update the test
	''' button but raise no change events.
	''' </summary>
	Dim OnSetData, mLocalService, mServerMode As Boolean

	Public Sub Fill()
		LabelTitle.Text = [To].Language("TCP Einstellungen", "Impostazione TCP", "TCP Settings")
		LabelServer.Text = [To].Language("IP oder Name des Servers", "IP o nome del Server", "IP or Name of the Server")
		LabelPort.Text = [To].Language("Port Nummer", "Numero del Port", "Port number")
		bTest.Text = [To].Language("PING Test", "PING Test", "PING Test")
		bServices.Text = [To].Language("Dienste", "Servizi", "Services")
		IsFilled = True
	End Sub

	Public Sub Clear()
		Settings = Nothing
	End Sub

	Public Sub Quit()
		Settings = Nothing
	End Sub

	''' <summary>
	''' IsServerMode is set before the text boxes are filled, so the name box then shows the
	''' computer name in server mode and the stored name otherwise.
	''' </summary>
	Public Sub SetData(ByVal Value As TcpSettings)
		OnSetData = True
		Settings = Value
		IsServerMode = Value.IsServerMode
		If IsServerMode Then
			TextServerName.Text = Global.My.Computer.Name
		Else
			TextServerName.Text = Settings.ServerName
		End If
		TextPort.Text = Settings.PortNumber.ToString
		OnSetData = False
	End Sub

	''' <summary>
	''' Fills the object passed in, whose parameter shadows the Settings field. In server mode the
	''' object's ServerName is left unchanged.
	''' </summary>
	Public Sub GetData(ByVal Settings As TcpSettings)
		With Settings
			If Not IsServerMode Then .ServerName = TextServerName.Text
			' Val reads the leading number, so "8080x" gives 8080 and empty text gives 0.
			' A value outside the Integer range gives 0.
			If Val(TextPort.Text) >= Integer.MinValue AndAlso Val(TextPort.Text) <= Integer.MaxValue Then
				.PortNumber = CInt(Val(TextPort.Text))
			Else
				.PortNumber = 0
			End If
		End With
	End Sub

	Public Sub ShowServicesButton(ByVal Value As Boolean)
		bServices.Visible = Value
	End Sub

	<ComponentModel.Browsable(True)>
	<ComponentModel.Category("Appearance")>
	Public Property IsLocalService() As Boolean
		Get
			Return mLocalService
		End Get
		Set(ByVal Value As Boolean)
			mLocalService = Value
			If Value AndAlso TextServerName.Text = "" Then
				TextServerName.Text = Global.My.Computer.Name
			End If
			' A local service hides the ping test and moves the services button into its slot.
			' Otherwise the button sits 6 pixels below the test button: bTest at Top 10 with
			' Height 23 puts bServices at 39.
			bTest.Visible = Not Value
			If Value Then
				bServices.Top = bTest.Top
			Else
				bServices.Top = bTest.Top + bTest.Height + 6
			End If
		End Set
	End Property

	<ComponentModel.Browsable(True)>
	<ComponentModel.Category("Appearance")>
	Private Property IsServerMode() As Boolean
		Get
			Return mServerMode
		End Get
		Set(ByVal Value As Boolean)
			mServerMode = Value
			If Value AndAlso TextServerName.Text = "" Then
				TextServerName.Text = Global.My.Computer.Name
			End If
			' In server mode the name can be neither edited nor pinged.
			TextServerName.Enabled = Not Value
			LabelServer.Enabled = Not Value
			bTest.Enabled = Not Value
		End Set
	End Property

	Public Function Validate() As Boolean
		' Port must be above 0 and below 2^16. The server name is only required outside server
		' mode.
		If Val(TextPort.Text) > 0 AndAlso Val(TextPort.Text) < 2 ^ 16 Then
			If IsServerMode Then
				Return True
			Else
				Return TextServerName.Text.Trim > ""
			End If
		Else
			Return False
		End If
	End Function

	Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles bTest.Click
		' In server mode no test runs: state is PingReady and MySettings stays a new, unfilled
		' TcpSettings.
		Dim state As TcpConnectionStates
		Dim MySettings As New TcpSettings
		If IsServerMode Then
			state = TcpConnectionStates.PingReady
		Else
			GetData(MySettings)
			state = MySettings.TestConnection
			Select Case state
				Case TcpConnectionStates.ConfigFailed
					[Do].Msg([To].Language("Ungültige Eingaben", "Immissioni non corrette", "Invalid input"), MsgBoxStyle.Critical)
				Case TcpConnectionStates.PingFailed
					[Do].Msg([To].Language("Das PING bleibt ohne Rückmeldung", "Il PING rimane senza risposta", "The PING is without response"), MsgBoxStyle.Critical)
				Case TcpConnectionStates.PingReady
					[Do].Msg([To].Language("Ok" & vbNewLine & vbNewLine & "der Server antwortet (Ping erhalten)", "Ok" & vbNewLine & vbNewLine & "il Server risponde correttamente (Ping ricevuto)", "Ok" & vbNewLine & vbNewLine & "the server is responses (Ping received)"), MsgBoxStyle.Information)
				Case Else
					[Do].Msg(MySettings.TestConnection.ToString)
			End Select
		End If
		' Raised in both modes, after any message.
		RaiseEvent TcpTestResult(Me, New TcpSettingsTestEventArgs(MySettings, state))
	End Sub

	Public Sub OpenServices()
		Try
			' The shortcut is written to the Temp folder, started, then deleted. A failed delete
			' is ignored, and other errors go to [Do].Msg.
			Dim shortcut As String = Environment.GetEnvironmentVariable("Temp") & "\Services.lnk"

			CreateShortCut("%SystemRoot%\system32\services.msc", shortcut, "Services", "%HOMEDRIVE%%HOMEPATH%", "/s")

			Dim info As New IO.FileInfo(shortcut)
			If info.Exists Then
				Run(shortcut)
				Try
					info.Delete()
				Catch ex As Exception
				End Try
			End If

		Catch ex As Exception
			[Do].Msg(ex.Message)
		End Try
	End Sub

	Private Function CreateShortCut(
	   ByVal ExeFile As String,
	   ByVal ShortCutFile As String,
	   ByVal Description As String,
	   ByVal WorkingDir As String,
	   ByVal Arguments As String) As Boolean

		Try
			Dim WshShell
			Dim objShortCut

			' Late-bound COM calls through WScript.Shell.
			WshShell = CreateObject("WScript.Shell")
			' The check ignores case, so "x.LNK" is kept and "x" becomes "x.lnk".
			If Not ShortCutFile.ToLower.EndsWith(".lnk") Then
				ShortCutFile &= ".lnk"
			End If
			objShortCut = WshShell.CreateShortcut(ShortCutFile)
			With objShortCut
				.TargetPath = ExeFile
				' WindowStyle 1 opens the target in a normal window.
				.WindowStyle = 1
				.Description = Description
				.WorkingDirectory = WorkingDir
				.Arguments = Arguments
				.Save()
			End With
			' On any exception the function falls through and returns the Boolean default, False.
			Return True
		Catch
		End Try
	End Function

	''' <summary>
	''' Returns the started process, or Nothing after the error text is passed to [Do].Msg.
	''' </summary>
	Public Function Run(ByVal FileName As String) As Process
		Try
			Dim info As New ProcessStartInfo(FileName)
			Return Process.Start(info)
		Catch ex As Exception
			[Do].Msg(ex.Message)
		End Try
		Return Nothing
	End Function

	Private Sub ServerOrPort_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles TextServerName.TextChanged, TextPort.TextChanged
		If Not IsFilled Then Exit Sub
		' The test button is enabled only for valid input outside server mode.
		bTest.Enabled = Validate() AndAlso Not IsServerMode
		If Not OnSetData Then
			' A fresh object is filled each time, so listeners get the current text box values
			' rather than the object given to SetData.
			Dim MySettings As New TcpSettings
			GetData(MySettings)
			RaiseEvent TcpChanged(Me, New TcpSettingsEventArgs(MySettings))
			RaiseEvent AfterValueChange(Me, e)
		End If
	End Sub

	Public Event TcpTestResult(ByVal sender As Object, ByVal e As TcpSettingsTestEventArgs)

	Public Event TcpChanged(ByVal sender As Object, ByVal e As TcpSettingsEventArgs)

	Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs)

	Private Sub bServices_Click(sender As Object, e As EventArgs) Handles bServices.Click
		OpenServices()
	End Sub
End Class
End Namespace
