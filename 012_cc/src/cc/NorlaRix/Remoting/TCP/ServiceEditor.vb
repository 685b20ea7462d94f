' Shows and controls one Windows service inside a user control. SetData stores the service name
' and refreshes the status label and the start/stop buttons. The buttons' CheckedChanged handlers
' call StartService or StopService, which raise StateChanging before acting and then refresh
' again. Each refresh reads the live status through a new ServiceController, disposes it, and
' raises StateChanged only when the result differs from LastState, which ServiceStatus returns.
' Fill should run before SetData, because FillLabels copies Label1's current text into the status
' prefix that later refreshes append the state to.
#Region "Imports"
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.IO
Imports System.Runtime.InteropServices
#End Region

Namespace cc.NorlaRix.Remoting.TCP
  Public Class ServiceEditor : Inherits System.Windows.Forms.UserControl : Implements IServiceEditor
#Region "Declarations"
    ''' <summary>
    ''' True while SetServiceStatus sets the buttons' Checked state, so the CheckedChanged handlers
    ''' still reach StartService or StopService but both return at once instead of acting on a
    ''' programmatic change.
    ''' </summary>
    Private OnSet As Boolean
    Private ServiceId As String
    ''' <summary>
    ''' Set after the first failed status read, so the not-installed label and the ErrorOccured
    ''' event are produced only once; later failures just return Nothing.
    ''' </summary>
    Private ServiceMSGDone As Boolean
    Private Texts As Language
    Private mCultureId As String
    ''' <summary>
    ''' Last state reported by SetServiceStatus or MyService; compared on each refresh so
    ''' StateChanged fires only on a change, and returned by ServiceStatus, StartService and
    ''' StopService.
    ''' </summary>
    Private LastState As ServiceStates
#End Region

#Region "Constructor / Destructor"
    Sub New()
      ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
      InitializeComponent()
    End Sub

#End Region

#Region "Public Methods"
    Public Sub Fill()
      FillLabels()
    End Sub

    Public Sub SetData(ByVal ServiceId As String)
      Me.ServiceId = ServiceId
      SetServiceStatus()
    End Sub

    Public Function GetData() As String
      Return ServiceId
    End Function

    Public WriteOnly Property StartText() As String
      Set(ByVal Value As String)
        Me.bStart.Text = Value
      End Set
    End Property
    Public WriteOnly Property StopText() As String
      Set(ByVal Value As String)
        Me.bStop.Text = Value
      End Set
    End Property


#End Region
#Region "Private Methods"
    ''' <summary>
    ''' English state texts are set first and stay for any LanguageId other than DE or IT, where
    ''' Label1 and the buttons keep their designer text. The status prefix is taken from Label1 at
    ''' the end, so if this runs after a refresh in English, the prefix already contains the
    ''' previous state text.
    ''' </summary>
    Private Sub FillLabels()

      Me.Texts.NotInstalledText = "not installed"
      Me.Texts.RunningText = "running"
      Me.Texts.StoppedText = "stopped"
      Me.Texts.PausedText = "paused"


      Select Case Me.LanguageId
        Case "DE"
          Me.Label1.Text = "Dienststatus:"
          Me.bStart.Text = "Dienst starten"
          Me.bStop.Text = "Dienst beenden"
          Me.bServices.Text = "Dienste"

          Me.Texts.NotInstalledText = "nicht installiert"
          Me.Texts.RunningText = "gestartet"
          Me.Texts.StoppedText = "beendet"
          Me.Texts.PausedText = "angehalten"


        Case "IT"
          Me.Label1.Text = "Stato del servizio:"
          Me.bStart.Text = "Avvia il servizio"
          Me.bStop.Text = "Arresta il servizio"

          Me.bServices.Text = "Servizi"

          Me.Texts.NotInstalledText = "non installato"
          Me.Texts.RunningText = "avviato"
          Me.Texts.StoppedText = "arrestato"
          Me.Texts.PausedText = "sospeso"
        Case ""
        Case Else
      End Select
      Me.Texts.StatusText = Label1.Text
    End Sub

    ''' <summary>
    ''' Reads the status once and disposes the controller straight away. The label shows the
    ''' localized text for Running, Stopped and Paused and the enum name for any other status, e.g.
    ''' StartPending. Only Running checks bStart; every other status, paused included, checks bStop
    ''' and counts as Stopped.
    ''' </summary>
    Private Sub SetServiceStatus()
      Dim oCtl As ServiceController = Me.MyService
      If oCtl Is Nothing Then Exit Sub

      Dim oSrvc As ServiceControllerStatus = oCtl.Status
      oCtl.Dispose()
      Dim oSrvcStat As ServiceStates
      Dim sSrvcStat As String

      Select Case oSrvc
        Case ServiceControllerStatus.Running
          sSrvcStat = Me.Texts.RunningText
        Case ServiceControllerStatus.Stopped
          sSrvcStat = Me.Texts.StoppedText
        Case ServiceControllerStatus.Paused
          sSrvcStat = Me.Texts.PausedText
        Case Else
          sSrvcStat = oSrvc.ToString
      End Select
      '
      Me.Label1.Text = Me.Texts.StatusText & "   " & sSrvcStat
      ' OnSet stays True until the end of the method, so the Checked changes below do not start or
      ' stop the service through the event handlers.
      Me.OnSet = True
      Me.bStart.Enabled = True
      Me.bStop.Enabled = True
      Select Case oSrvc

        Case ServiceControllerStatus.Running
          Me.bStart.Checked = True
          oSrvcStat = ServiceStates.Running
        Case Else
          Me.bStop.Checked = True
          oSrvcStat = ServiceStates.Stopped
      End Select

      If oSrvcStat <> Me.LastState Then
        Me.LastState = oSrvcStat
        RaiseEvent StateChanged(Me, New ServiceEditorArgs(oSrvcStat, oSrvcStat.ToString))
      End If

      ' The button matching the current state is disabled, leaving only the opposite action
      ' clickable.
      Me.bStart.Enabled = Not Me.bStart.Checked
      Me.bStop.Enabled = Not Me.bStop.Checked
      Me.OnSet = False
    End Sub

    ''' <summary>
    ''' Reading Status forces a query of the service, which throws when no service has that name; on
    ''' success the caller owns and must dispose the returned controller. On failure the controller
    ''' is disposed, and only on the first failure are the label, the buttons and LastState set to
    ''' the error state and StateChanged raised with the exception message.
    ''' </summary>
    Private Function MyService() As ServiceController
      Dim oService As New ServiceController(Me.ServiceId)
      Try
        Dim oStat As Object = oService.Status
        Return oService
      Catch iEx As Exception
        oService.Dispose()
        If ServiceMSGDone Then Return Nothing
        Me.ServiceMSGDone = True
        Me.LastState = ServiceStates.ErrorOccured
        Me.Label1.Text = Me.Texts.StatusText & "   " & Me.Texts.NotInstalledText
        Me.bStart.Enabled = False
        Me.bStop.Enabled = False
        RaiseEvent StateChanged(Me, New ServiceEditorArgs(ServiceStates.ErrorOccured, iEx.Message))
        Return Nothing
      End Try
    End Function

#End Region
#Region "Language"
    Private Structure Language
      Public StatusText As String
      Public NotInstalledText As String
      Public RunningText As String
      Public StoppedText As String
      Public PausedText As String
    End Structure
    <Browsable(False), _
    DesignerSerializationVisibility( _
        DesignerSerializationVisibility.Hidden)> _
   Public Property LanguageId() As String
      Get
        ' Comparing a string with Nothing also matches an empty string, so both fall back to the
        ' application culture, upper-cased to match the cases in FillLabels; a German culture
        ' gives DE.
        If Me.mCultureId = Nothing Then Me.mCultureId = Global.My.Application.Culture.TwoLetterISOLanguageName.ToUpper
        Return Me.mCultureId
      End Get
      Set(ByVal Value As String)
        Me.mCultureId = Value
      End Set
    End Property

#End Region
#Region "Public"
    Public ReadOnly Property ServiceStatus() As ServiceStates Implements IServiceEditor.ServiceStatus
      Get
        Return Me.LastState
      End Get
    End Property
    Public Class ServiceEditorArgs
      Private mState As ServiceStates
      Private mMessage As String
      Public Sub New()
      End Sub
      Friend Sub New(ByVal State As ServiceStates, ByVal Message As String)
        Me.mState = State
        Me.mMessage = Message
      End Sub
      Public ReadOnly Property State() As ServiceStates
        Get
          Return Me.mState
        End Get
      End Property
      Public ReadOnly Property Message() As String
        Get
          Return Me.mMessage
        End Get
      End Property
    End Class
    ''' <summary>
    ''' Passed to StateChanging handlers; setting Cancel to True keeps StartService or StopService
    ''' from changing the service.
    ''' </summary>
    Public Class ServiceEditorBeforeArgs
      Inherits ServiceEditorArgs
      Public Cancel As Boolean
      Private mNewState As Boolean
      Friend Sub New(ByVal State As ServiceStates, ByVal NewState As ServiceStates, ByVal Message As String)
        MyBase.New(State, Message)
        ' CBool turns the target enum value into a flag: zero gives False, any other value True.
        Me.mNewState = CBool(NewState)
      End Sub
      Public ReadOnly Property NewState() As Boolean
        Get
          Return Me.mNewState
        End Get
      End Property
    End Class
#End Region
    ''' <summary>
    ''' Fires on every Checked change, including those made in SetServiceStatus, which OnSet turns
    ''' into no-ops.
    ''' </summary>
    Private Sub bStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStart.CheckedChanged
      StartService()
    End Sub
    Private Sub bStop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStop.CheckedChanged
      StopService()
    End Sub
#Region "IServiceEditor"
    ''' <summary>
    ''' Does nothing when the service already runs. Otherwise StateChanging handlers may set Cancel,
    ''' and then only the display is refreshed. After Start the call blocks for up to 12 seconds; if
    ''' the service is not running by then, WaitForStatus throws, and the catch shows the message
    ''' and refreshes the buttons to the real state.
    ''' </summary>
    Function StartService() As ServiceStates Implements IServiceEditor.StartService
      If Me.OnSet Then Exit Function
      Dim oSrvc As ServiceController = Nothing
      Try
        oSrvc = New ServiceController(Me.ServiceId)
        Dim oSt = oSrvc.Status
        Dim oSrvcSt As ServiceStates = CType(oSt, ServiceStates)
        If oSrvcSt <> ServiceControllerStatus.Running Then
          Dim oArg As New ServiceEditorBeforeArgs(oSrvcSt, ServiceStates.Running, ServiceStates.Running.ToString)
          RaiseEvent StateChanging(Me, oArg)
          If Not oArg.Cancel Then
            oSrvc.Start()
            oSrvc.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(0, 0, 12))
            SetServiceStatus()
          Else
            SetServiceStatus()
          End If
        End If
      Catch ex As Exception
        ' The error is shown and the buttons are set to the actual state of the service.
        cc.Do.Msg(ex.Message)
        SetServiceStatus()
      Finally
        If oSrvc IsNot Nothing Then oSrvc.Dispose()
      End Try
      Return Me.LastState
    End Function

    ''' <summary>
    ''' Goes through MyService, so a missing service reports the error once and the function returns
    ''' the default ServiceStates value without stopping anything. Unlike StartService, exceptions,
    ''' a 12-second wait timeout included, are not shown; the display is just refreshed.
    ''' </summary>
    Function StopService() As ServiceStates Implements IServiceEditor.StopService
      If Me.OnSet Then Exit Function
      ' MyService creates a new ServiceController; this one is used for the whole stop request.
      Dim oCtl As ServiceController = Me.MyService
      If oCtl Is Nothing Then Exit Function
      Try
        Dim oSrvcSt As ServiceStates = CType(oCtl.Status, ServiceStates)
        If oSrvcSt <> ServiceStates.Stopped Then
          Dim oArg As New ServiceEditorBeforeArgs(oSrvcSt, ServiceStates.Stopped, ServiceStates.Stopped.ToString)
          RaiseEvent StateChanging(Me, oArg)
          If Not oArg.Cancel Then
            oCtl.Stop()
            oCtl.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 12))
            SetServiceStatus()
          Else
            SetServiceStatus()
          End If

        End If

      Catch ex As Exception
        SetServiceStatus()
      Finally
        ' oCtl cannot be Nothing here, because that case leaves the function before the Try.
        oCtl.Dispose()
      End Try
      Return Me.LastState
    End Function

    Public Event StateChanging As IServiceEditor.StateChangingEventHandler Implements IServiceEditor.StateChanging
    Public Event StateChanged As IServiceEditor.StateChangedEventHandler Implements IServiceEditor.StateChanged

#End Region
    ''' <summary>
    ''' Shows or hides the button that opens the Services console.
    ''' </summary>
    Property AllowOpenServices() As Boolean
      Get
        Return Me.bServices.Visible
      End Get
      Set(ByVal Value As Boolean)
        Me.bServices.Visible = Value
      End Set
    End Property

    ''' <summary>
    ''' The shortcut in the Temp folder runs services.msc with /s and the user's home folder as
    ''' start directory. It is launched only if it was actually written, and a failed delete
    ''' afterwards is ignored.
    ''' </summary>
    Private Sub OpenServices()
      Try


        Dim sTemp As String = Environment.GetEnvironmentVariable("Temp") & "\Services.lnk"
        CreateShortCut("%SystemRoot%\system32\services.msc", sTemp, "Services", "%HOMEDRIVE%%HOMEPATH%", "/s")
        Dim oLnk As New FileInfo(sTemp)
        If oLnk.Exists Then
          Run(sTemp)
          Try
            oLnk.Delete()
          Catch ex As Exception
          End Try
        End If
      Catch ex As Exception
        cc.Do.Msg(ex.Message)
      End Try
    End Sub
    ''' <summary>
    ''' Uses the WScript.Shell COM object through late binding; the .lnk extension is appended when
    ''' missing. Any failure returns False instead of throwing, and OpenServices then finds no file
    ''' and does nothing.
    ''' </summary>
    Private Function CreateShortCut( _
                      ByVal ExeFile As String, _
                       ByVal ShortCutFile As String, _
                    ByVal Description As String, _
                    ByVal WorkingDir As String, _
                    ByVal Arguments As String) As Boolean
      Try
        Dim shell, shortcut

        'Create a Shell object
        shell = CreateObject("WScript.Shell")

        If ShortCutFile.ToLower.EndsWith(".lnk") = False Then
          ShortCutFile = ShortCutFile & ".lnk"
        End If

        'Create a shortcut
        shortcut = shell.CreateShortcut(ShortCutFile)
        With shortcut
          'TargetPath property is the executable file
          .TargetPath = ExeFile
          'Define the style of window, 1-Normal focus, 
          '2-Minimized with focus, 3-Maximized with focus, 
          '4-Normal without focus, 7-minimized without focus
          .WindowStyle = 1
          'Description property is the "Comment" of the shortcut
          .Description = Description
          'WorkingDirectory property is "Start In"
          .WorkingDirectory = WorkingDir
          'Arguments property means the "Target" argument
          .Arguments = Arguments
          'This method must be called to save the change
          .Save()
        End With

        Return True

      Catch ex As Exception
        Return False

      End Try


    End Function
    ''' <summary>
    ''' ProcessStartInfo uses the shell by default on the .NET Framework, so a .lnk file opens its
    ''' target. On failure the message is shown and Nothing is returned.
    ''' </summary>
    Function Run(ByVal FileName As String) As Process
      Try
        Dim StartInfo As ProcessStartInfo
        StartInfo = New ProcessStartInfo(FileName)
        Return Process.Start(StartInfo)


      Catch ex As Exception
        cc.Do.Msg(ex.Message)

      End Try
      Return Nothing
    End Function

    Private Sub bServices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bServices.Click
      OpenServices()
    End Sub
  End Class
End Namespace
