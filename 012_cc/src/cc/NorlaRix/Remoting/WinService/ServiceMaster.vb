' Controls one Windows service, given either by name or by a ServiceController. It reports the
' service's status, starts and stops it with a 12-second wait, hands itself to a ServiceForm, and
' can open the system Services console. The Service property creates the controller lazily and
' Quit releases it. StartService and StopService use the field directly, so after Quit they do
' nothing until a read of Status or Service builds a new controller. Outcomes go to LogFile, which
' falls back to Application.LogFile when unset.
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Configuration.Install
Imports System.Environment
Imports System.IO
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Configuration

Namespace cc.NorlaRix.Remoting.WinService
    Public Class ServiceMaster

        Private mLogFile As LogFile
        Public Property LogFile() As LogFile
            Get
                Return mLogFile
            End Get
            Set(ByVal Value As LogFile)
                mLogFile = Value
            End Set
        End Property

        Private mServiceName As String

        Public Sub New(ByVal ServiceName As String)

            Me.mServiceName = ServiceName
            ' Reading Service here creates the controller from mServiceName at once, so the field
            ' is set before any start or stop call.
            Me.mService = Me.Service

        End Sub

        Public Sub New(ByVal Service As ServiceController)

            ' This constructor leaves mServiceName unset, so ServiceName returns Nothing for an
            ' object built this way.
            Me.mService = Service

        End Sub

        Private mService As ServiceController

        Public Sub Quit()
            ' Clearing the field after Dispose lets the Service property build a fresh controller
            ' on its next read.
            If mService IsNot Nothing Then mService.Dispose()
            mService = Nothing
        End Sub

#Region " Service props and status "

        Public Sub EditService()

            Using frmMngr As New ServiceForm
                frmMngr.Fill(Me)
            End Using

        End Sub

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return (Status = ServiceControllerStatus.Running)
            End Get
        End Property

        Public ReadOnly Property Status() As System.ServiceProcess.ServiceControllerStatus
            Get
                Try
                    ' Refresh discards the controller's cached status, so each read asks the
                    ' service control manager again.
                    Service.Refresh()
                    Return Service.Status
                Catch ex As Exception
                End Try
            End Get
        End Property

        Public Sub StartService()
            If mService Is Nothing Then Return

            Try
                If mService.Status <> ServiceControllerStatus.Running Then

                    mService.Start()
                    ' A failed start or a timeout is caught below and only logged, so the success
                    ' line is written only once Running is reached.
                    mService.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(0, 0, 12))

                    Log("NT Service started " & Now.ToString)

                End If
            Catch ex As Exception
                Log("NT Service start failed", ex.Message)
            End Try

        End Sub

        Public Sub StopService()
            If mService Is Nothing Then Return

			Try
				If mService.Status <> ServiceControllerStatus.Stopped Then

					mService.Stop()
					mService.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 12))

					Log("Service stopped")

				Else
					Log("Service was stopped")
                End If
			Catch ex As Exception
                Log("Error on stopping the service", ex.Message)
			End Try

        End Sub

		Public ReadOnly Property ServiceName() As String
			Get
				Return mServiceName
			End Get
		End Property

		Public ReadOnly Property Service() As ServiceController
			Get
				Dim Controller As ServiceController
				' The controller is built only on first need; later reads return the same instance
				' until Quit clears it.
				If mService Is Nothing Then
					Controller = New ServiceController(ServiceName)
					Try
						mService = Controller
						Log("Service located")


					Catch ex As Exception
                        Log("Service not located", ex.Message)
                    End Try
                End If
                Return mService
            End Get
        End Property

        Private Sub Log(ByVal Text As String)
            Log(Text, String.Empty)
        End Sub

        Private Sub Log(ByVal Text As String, ByVal Message As String)
            ' The application-wide log is looked up lazily and kept once found; if neither is set,
            ' messages are silently dropped.
            If LogFile Is Nothing Then
                LogFile = Application.LogFile
            End If
            If LogFile Is Nothing Then Return
            LogFile.Log(Text, Message)
        End Sub

#End Region

        Public Sub OpenServices()
            Try
                ' A temporary shortcut in the Temp folder is launched through the shell and then
                ' deleted, and a failed delete is ignored. Whether anything is launched depends on
                ' the file existing, not on the result of CreateShortCut.
                Dim ShortCut As String = Environment.GetEnvironmentVariable("Temp") & "\Services.lnk"
                CreateShortCut("%SystemRoot%\system32\services.msc", ShortCut, "Services", "%HOMEDRIVE%%HOMEPATH%", "/s")
                Dim file As New FileInfo(ShortCut)
                If file.Exists Then
                    Dim psi As New ProcessStartInfo(ShortCut)
                    Diagnostics.Process.Start(psi)
                    Try
                        file.Delete()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                [Do].Msg(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds a .lnk file through the late-bound WScript.Shell COM object, appending the .lnk
        ''' suffix to the name when it is missing. Any failure lands in the empty Catch, and the
        ''' function then returns False, the Boolean default.
        ''' </summary>
        Private Function CreateShortCut(ByVal ExeFile As String, ByVal ShortCutFile As String _
                , ByVal Description As String, ByVal WorkingDir As String _
                , ByVal Arguments As String) As Boolean
            Try
                Dim MyShell As Object = CreateObject("WScript.Shell")
                If ShortCutFile.ToLower.EndsWith(".lnk") = False Then
                    ShortCutFile &= ".lnk"
                End If
                Dim myShortcut As Object = MyShell.CreateShortcut(ShortCutFile)
                With myShortcut
                    .TargetPath = ExeFile
                    .WindowStyle = 1
                    .Description = Description
                    .WorkingDirectory = WorkingDir
                    .Arguments = Arguments
                    .Save()
                End With
                Return True
            Catch ex As Exception
            End Try
        End Function


    End Class
End Namespace
