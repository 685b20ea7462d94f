' Shows one Windows service's status in a localized label and lets the user start or stop it
' through two radio buttons. Fill stores the service id, loads the language texts and then reads
' the status; every start or stop attempt ends by re-reading it through SetServiceStatus. That
' method checks the matching radio button and raises StateChanged only when the coarse state
' differs from the last one seen. StateChanging fires before any start or stop and lets a handler
' cancel it. The OnSet flag couples the status refresh to the radio-button handlers, and a button
' opens the Services console.
Imports System.ComponentModel
Public Class ServiceEditor
    Implements IServiceEditor

#Region "    Methods "

    ''' <summary>
    ''' FillLabels must run before SetServiceStatus, because it captures Label1's caption into
    ''' Texts.StatusText, which the status text is appended to.
    ''' </summary>
    Public Sub Fill(ByVal ServiceId As String)
        Me.ServiceId = ServiceId
        FillLabels()
        SetServiceStatus()
    End Sub

    Public WriteOnly Property StartText() As String
        Set(ByVal value As String)
            RadioButton1.Text = value
        End Set
    End Property

    Public WriteOnly Property StopText() As String
        Set(ByVal value As String)
            RadioButton2.Text = value
        End Set
    End Property

    Private Sub FillLabels()
        ' English texts are set first as defaults. Only "DE" and "IT" override them; any other
        ' language keeps these and the designer captions.
        Texts.NotInstalledText = "not installed"
        Texts.RunningText = "running"
        Texts.StoppedText = "stopped"
        Texts.PausedText = "paused"

        Select Case LanguageId
            Case "DE"
                Label1.Text = "Dienststatus:"
                RadioButton1.Text = "Dienst starten"
                RadioButton2.Text = "Dienst beenden"
                Button1.Text = "Dienste"
                Texts.NotInstalledText = "nicht installiert"
                Texts.RunningText = "gestartet"
                Texts.StoppedText = "beendet"
                Texts.PausedText = "angehalten"
            Case "IT"
                Label1.Text = "Stato del servizio:"
                RadioButton1.Text = "Avvia il servizio"
                RadioButton2.Text = "Arresta il servizio"
                Button1.Text = "Servizi"
                Texts.NotInstalledText = "non installato"
                Texts.RunningText = "avviato"
                Texts.StoppedText = "arrestato"
                Texts.PausedText = "sospeso"
        End Select

        ' Captured after localization so SetServiceStatus can rebuild the label as caption plus
        ' status, e.g. "Dienststatus:   gestartet".
        Texts.StatusText = Label1.Text
    End Sub

    <Browsable(False)> _
    Public Property LanguageId() As String
        Get
            ' When no language was assigned, falls back to the application culture's two-letter
            ' code in upper case, e.g. "de" becomes "DE", matching the cases in FillLabels.
            If mCultureId = Nothing Then
                mCultureId = My.Application.Culture.TwoLetterISOLanguageName.ToUpper
            End If
            Return mCultureId
        End Get
        Set(ByVal value As String)
            mCultureId = value
        End Set
    End Property

    Private Sub SetServiceStatus()
        ' MyService returns Nothing when the service cannot be queried, and has already shown the
        ' not-installed text in that case.
        If MyService() Is Nothing Then Return
        Dim State As ServiceStates
        Dim ServiceState As System.ServiceProcess.ServiceControllerStatus = MyService().Status
        Dim Message As String
        Select Case ServiceState
            Case ServiceProcess.ServiceControllerStatus.Running
                Message = Texts.RunningText
            Case ServiceProcess.ServiceControllerStatus.Stopped
                Message = Texts.StoppedText
            Case ServiceProcess.ServiceControllerStatus.Paused
                Message = Texts.PausedText
            ' Statuses without a localized text, such as pending ones, show their enum name.
            Case Else
                Message = ServiceState.ToString
        End Select

        Label1.Text = Texts.StatusText & "   " & Message
        ' Raised while the radio buttons are checked below, so their CheckedChanged handlers
        ' return at once instead of starting or stopping the service.
        OnSet = True
        RadioButton1.Enabled = True
        RadioButton2.Enabled = True
        Select Case ServiceState
            Case ServiceProcess.ServiceControllerStatus.Running
                RadioButton1.Checked = True
                State = ServiceStates.Running
            ' Every status other than Running counts as Stopped here. Paused, for example, shows
            ' "paused" in the label but checks the stop button and reports Stopped.
            Case Else
                RadioButton2.Checked = True
                State = ServiceStates.Stopped
        End Select
        ' StateChanged fires only on a transition, so repeated refreshes with an unchanged service
        ' raise nothing.
        If State <> LastState Then
            LastState = State
            RaiseEvent StateChanged(Me, New ServiceEditorArgs(State, State.ToString))
        End If
        OnSet = False
    End Sub

    ''' <summary>
    ''' Builds a fresh controller on each call and reads Status once to prove the service can be
    ''' queried.
    ''' </summary>
    Private Function MyService() As cc.NorlaRix.Remoting.ServiceController
        Dim Service As cc.NorlaRix.Remoting.ServiceController = Nothing
        Service = New cc.NorlaRix.Remoting.ServiceController(ServiceId)
        Try
            Dim Dummy As Object = Service.Status
        Catch Ex As Exception
            ' Only the first failure updates the label, disables both buttons and raises
            ' ErrorOccured. The flag is not reset in this class, so later failures just return
            ' Nothing.
            If ServiceMSGDone = False Then
                ServiceMSGDone = True
                LastState = ServiceStates.ErrorOccured
                Label1.Text = Texts.StatusText & "   " & Texts.NotInstalledText
                RadioButton1.Enabled = False
                RadioButton2.Enabled = False
                RaiseEvent StateChanged(Me, New ServiceEditorArgs(ServiceStates.ErrorOccured, Ex.Message))
            End If
            Return Nothing
        End Try
        Return Service
    End Function

    ''' <summary>
    ''' True only while SetServiceStatus changes the radio buttons.
    ''' </summary>
    Private OnSet As Boolean
    Private ServiceId As String
    Private ServiceMSGDone As Boolean
    Private Texts As Language
    Private mCultureId As String
    Private LastState As ServiceStates

#End Region

#Region "    Class ServiceEditorArgs "

    Class ServiceEditorArgs
        Public ReadOnly Property State() As ServiceStates
            Get
                Return mState
            End Get
        End Property
        Private mState As ServiceStates
        Public ReadOnly Property Message() As String
            Get
                Return mMessage
            End Get
        End Property
        Private mMessage As String

        Friend Sub New(ByVal State As ServiceStates, ByVal Message As String)
            mState = State
            mMessage = Message
        End Sub

        Public Sub New()
        End Sub
    End Class

#Region "    Class ServiceEditorBeforeArgs "

    ''' <summary>
    ''' Handlers of StateChanging can set Cancel to stop the pending start or stop. The status is
    ''' refreshed either way.
    ''' </summary>
    Class ServiceEditorBeforeArgs
        Inherits ServiceEditorArgs
        Public Cancel As Boolean
        Public ReadOnly Property NewState() As Boolean
            Get
                Return mNewState
            End Get
        End Property
        Private mNewState As Boolean

        Friend Sub New(ByVal State As ServiceStates, ByVal NewState As ServiceStates, ByVal Message As String)
            MyBase.New(State, Message)
            mNewState = NewState
        End Sub

    End Class

#End Region

#End Region
#Region "    Structures "

    Private Structure Language
        Public StatusText As String
        Public NotInstalledText As String
        Public RunningText As String
        Public StoppedText As String
        Public PausedText As String
    End Structure

#End Region
#Region "    Implements IServiceEditor "

    Public Event StateChanging As IServiceEditor.StateChangingEventHandler Implements IServiceEditor.StateChanging

    Public Event StateChanged As IServiceEditor.StateChangedEventHandler Implements IServiceEditor.StateChanged

    ''' <summary>
    ''' Fires for both checking and unchecking, so one click runs both handlers. The one whose
    ''' target state already holds does nothing.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        StartService()
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        StopService()
    End Sub

    Public Function StartService() As ServiceStates Implements IServiceEditor.StartService
        ' Returns the enum's default value without touching the service while a refresh is in
        ' progress.
        If OnSet Then Return Nothing
        Try
            Dim Service As New cc.NorlaRix.Remoting.ServiceController(ServiceId)
            Dim State As ServiceStates = Service.Status
            If State <> ServiceProcess.ServiceControllerStatus.Running Then
                Dim Args As New ServiceEditorBeforeArgs(State, ServiceStates.Running, ServiceStates.Running.ToString)
                RaiseEvent StateChanging(Me, Args)
                If Args.Cancel = False Then
                    Service.Start()
                    ' Waits up to 12 seconds for Running. Failures from the start or the wait land
                    ' in the catch, which shows the message and refreshes the status.
                    Service.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, New TimeSpan(0, 0, 12))
                    SetServiceStatus()
                Else
                    SetServiceStatus()
                End If
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message)
            SetServiceStatus()
        End Try
        ' Reflects the state recorded by the last refresh. If the service was already running,
        ' that refresh is not repeated here.
        Return LastState
    End Function

    Public Function StopService() As ServiceStates Implements IServiceEditor.StopService
        If OnSet Then Return Nothing
        ' Unlike StartService, a missing service returns early, and the catch below refreshes
        ' without showing a message.
        If MyService() Is Nothing Then Return Nothing
        Try
            Dim State As ServiceStates = MyService.Status
            If State <> ServiceStates.Stopped Then
                Dim Args As New ServiceEditorBeforeArgs(State, ServiceStates.Stopped, ServiceStates.Stopped.ToString)
                RaiseEvent StateChanging(Me, Args)
                If Args.Cancel = False Then
                    MyService.Stop()
                    MyService.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 12))
                    SetServiceStatus()
                Else
                    SetServiceStatus()
                End If
            End If
        Catch Ex As Exception
            SetServiceStatus()
        End Try
        Return LastState
    End Function

    Public ReadOnly Property ServiceStatus() As ServiceStates Implements IServiceEditor.ServiceStatus
        Get
            Return LastState
        End Get
    End Property

#End Region

#Region "    Open Services "

    Public Property AllowOpenServices() As Boolean
        Get
            Return Button1.Visible
        End Get
        Set(ByVal value As Boolean)
            Button1.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a temporary shortcut to services.msc with the /s argument into the Temp folder, opens
    ''' it, and then deletes it. Failure to delete is ignored.
    ''' </summary>
    Private Sub OpenServices()
        'OpenServices.msc
        Try
            Dim FName As String = Environment.GetEnvironmentVariable("Temp") & "\Services.lnk"
            CreateShortCut("%SystemRoot%\system32\services.msc", FName, "Services", "%HOMEDRIVE%%HOMEPATH%", "/s")
            Dim FInfo As New System.IO.FileInfo(FName)
            ' Success is judged by the file existing, not by the Boolean CreateShortCut returns.
            If FInfo.Exists = True Then
                Run(FName)
                Try
                    FInfo.Delete()
                Catch Ex As Exception

                End Try
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message)
        End Try
    End Sub

    Private Function CreateShortCut(ByVal ExeFile As String, ByVal ShortCutFile As String, ByVal Description As String, ByVal WorkingDir As String, ByVal Arguments As String) As Boolean

        Try
            Dim ShellObject, ShortCut As Object
            ShellObject = CreateObject("WScript.Shell")
            ' Ensures a shortcut extension, e.g. "Services" becomes "Services.lnk".
            If ShortCutFile.ToLower.EndsWith(".lnk") = False Then ShortCutFile &= ".lnk"
            ShortCut = ShellObject.CreateShortcut(ShortCutFile)

            'set properties
            With ShortCut
                .TargetPath = ExeFile
                ' A WScript.Shell window style of 1 opens the target in a normal window.
                .WindowStyle = 1
                .Description = Description
                .WorkingDirectory = WorkingDir
                .Arguments = Arguments
                .Save()    'save the shortcut
            End With
            Return True
        Catch Ex As Exception

        End Try
        ' Reached only when creating or saving the shortcut throws.
        Return False
    End Function

    ''' <summary>
    ''' Starts the file through the process-start machinery. On failure it shows the message and
    ''' returns Nothing.
    ''' </summary>
    Public Function Run(ByVal FileName As String) As Process
        Try
            Dim SI As New ProcessStartInfo(FileName)
            Return Process.Start(SI)
        Catch Ex As Exception
            MsgBox(Ex.Message)
            Return Nothing
        End Try

    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OpenServices()
    End Sub

#End Region


End Class
