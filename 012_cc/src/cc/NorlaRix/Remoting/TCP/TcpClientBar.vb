' Status bar for one TcpClient that turns client states into a set of controls: a connection
' image, a text label, a progress bar, a run button and a traffic-light image. SetData attaches a
' client and derives a starting state from its settings and connection flags. After that, the
' client's events, handled through the WithEvents field, feed SetState. SetState stores the state
' and passes it to one helper per control, so each helper decides which states show, hide or
' recolor its control. The run button restarts the client, and the settings button is only passed
' on as the TcpSettingsClicked event.
Imports System.Drawing
Namespace cc.NorlaRix.Remoting.TCP
Public Class TcpClientBar
#Region "Public"
    ''' <summary>
    ''' The settings caption is passed in three languages to cc.To.Language. Empty then falls
    ''' through to every helper's fallback branch: error image, visible label, hidden progress bar,
    ''' enabled run button and red light.
    ''' </summary>
    Public Sub Fill()
        Me.btSettings.Text = cc.To.Language("TCP Einstellungen", "Impostazione TCP", "TCP Settings")
        Me.lbText.Text = TcpClient.TcpStateText(TcpClientStates.Disconnected)
        SetState(TcpClientStates.Empty)
    End Sub
    ''' <summary>
    ''' Dropping the WithEvents reference also detaches the Handles handlers, so the bar stops
    ''' reacting to the old client. Quit does the same.
    ''' </summary>
    Public Sub Clear()
        TcpClient = Nothing
    End Sub
    Public Sub Quit()
        TcpClient = Nothing
    End Sub
    ''' <summary>
    ''' Assigning this field hooks every handler below that names it in a Handles clause. It stays
    ''' Nothing until SetData is called.
    ''' </summary>
    Private WithEvents TcpClient As TcpClient
    ''' <summary>
    ''' The argument must not be Nothing, since its TcpInfo is read right away.
    ''' </summary>
    Public Sub SetData(ByVal TcpClient As TcpClient)
        Me.TcpClient = TcpClient
        ' A missing URL or a port of zero or less gives Error before any connection flags are
        ' read.
        If TcpClient.TcpInfo.TcpURL <= "" OrElse TcpClient.TcpInfo.TcpPort <= 0 Then
            SetState(TcpClientStates.Error)
        Else
            ' The two flags select one of four states. For example, IsBroadCasted False with
            ' IsConnected False gives Connecting, which shows the progress bar and a yellow light
            ' and hides the run button.
            If TcpClient.IsBroadCasted Then
                If TcpClient.IsConnected Then
                    SetState(TcpClientStates.BCConnected)
                Else
                    SetState(TcpClientStates.BCConnecting)
                End If
            Else
                If TcpClient.IsConnected Then
                    SetState(TcpClientStates.Connected)
                Else
                    SetState(TcpClientStates.Connecting)
                End If
            End If
        End If
    End Sub
    Public Function GetData() As TcpClient
        Return Me.TcpClient
    End Function
    ''' <summary>
    ''' Collapsed, the bar is 26 pixels wide with the light image at Left 0. IsExpanded reads that 0
    ''' back, so the light must be at 0 only in this mode.
    ''' </summary>
    Public Sub Collapse()
        Me.SuspendLayout()
        Me.Width = 26
        lbLightImage.Left = 0
        Me.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Expanded, the light sits at 130 in a 156-pixel bar, so it keeps the same 26-pixel slot at
    ''' the right edge.
    ''' </summary>
    Public Sub Expand()
        Me.SuspendLayout()
        lbLightImage.Left = 130
        Me.Width = 156
        Me.ResumeLayout()
    End Sub
    Public ReadOnly Property IsExpanded() As Boolean
        Get
            Return lbLightImage.Left <> 0
        End Get
    End Property
#End Region '"Public"
#Region "TcpClient Event Handling"
    ' Die Events des TcpClient sollen folgendes bewirken:
    ' - Je nach TcpState verschiedene Bilder zeigen
    '     (die TcpClientBar hat sozusagen ein eigenes Statemodell)
    Private Sub TcpClient_Connecting(ByVal sender As Object, ByVal e As EventArgs) Handles TcpClient.Connecting
        SetState(TcpClientStates.Connecting)
    End Sub
    Private Sub TcpClient_Connected(ByVal sender As Object, ByVal e As TcpClientEventArgs) Handles TcpClient.Connected
        SetState(TcpClientStates.Connected)
    End Sub
    Private Sub TcpClient_BCConnecting(ByVal sender As Object, ByVal e As TcpClientEventArgs) Handles TcpClient.BCConnecting
        SetState(TcpClientStates.BCConnecting)
    End Sub
    Private Sub TcpClient_BCConnected(ByVal sender As Object, ByVal e As TcpClientEventArgs) Handles TcpClient.BCConnected
        SetState(TcpClientStates.BCConnected)
    End Sub
    ''' <summary>
    ''' Disconnected alone would show the run button, but the event's own state then decides it
    ''' again. For example, a Quit state hides the button.
    ''' </summary>
    Private Sub TcpClient_DisConnected(ByVal sender As Object, ByVal e As TcpClientStateEventArgs) Handles TcpClient.DisConnected
        SetState(TcpClientStates.Disconnected)
        SetRunButton(e.State)
    End Sub
#End Region 'Tcp-Events
#Region "ProgressBar, Run-, Settings- u. Lightbutton"
    Private mState As TcpClientStates
    Public ReadOnly Property State() As TcpClientStates
        Get
            Return mState
        End Get
    End Property
    ''' <summary>
    ''' Initialized is ignored, so neither mState nor any control changes for it. Other states are
    ''' applied to each control in turn, then Refresh repaints at once.
    ''' </summary>
    Public Sub SetState(ByVal State As TcpClientStates)
        If State = TcpClientStates.Initialized Then Return
        mState = State
        SetConnImage(State)
        SetLabelText(State)
        SetProgressBar(State)
        SetRunButton(State)
        SetLightButton(State)
        Me.Refresh()
    End Sub
#Region "Private"
    ''' <summary>
    ''' The image is shown for the connecting states and hidden once connected. Every other state,
    ''' including Empty, Error and Disconnected, shows the error image.
    ''' </summary>
    Private Sub SetConnImage(ByVal State As TcpClientStates)
        Me.lbConnImage.Visible = True
        Select Case State
            Case TcpClientStates.Connecting
                Me.lbConnImage.Image = ImageConnecting
            Case TcpClientStates.Connected
                Me.lbConnImage.Image = ImageConnected
                Me.lbConnImage.Visible = False
            Case TcpClientStates.BCConnecting
                Me.lbConnImage.Image = ImageBCConnecting
            Case TcpClientStates.BCConnected
                Me.lbConnImage.Image = ImageBCConnected
                Me.lbConnImage.Visible = False
            Case Else
                Me.lbConnImage.Image = Global.My.Resources.TcpError24
        End Select
    End Sub
    ''' <summary>
    ''' The label is visible only for states outside the listed ones, where it shows the client's
    ''' text for that state. The Initialized case is never reached through SetState, which returns
    ''' early for it.
    ''' </summary>
    Private Sub SetLabelText(ByVal State As TcpClientStates)
        Select Case State
            Case TcpClientStates.Connected, TcpClientStates.BCConnected, TcpClientStates.Connecting, TcpClientStates.BCConnecting
                Me.lbText.Visible = False
            Case TcpClientStates.Initializing, TcpClientStates.Initialized, TcpClientStates.Quit
                Me.lbText.Visible = False
            Case Else
                Me.lbText.Visible = True
                Me.lbText.Text = TcpClient.TcpStateText(State)
        End Select
    End Sub
    ' Die ProgressBar nur bei den _laufenden_ Connecting und 
    ' Initializing-Phasen zeigen
    Private Sub SetProgressBar(ByVal State As TcpClientStates)
        Select Case State
            Case TcpClientStates.Initializing, TcpClientStates.Initialized, TcpClientStates.Connecting, TcpClientStates.BCConnecting
                Me.ProgressBar1.Visible = True
                Me.ProgressBar1.Value = 0
                lbText.Visible = False
            Case TcpClientStates.Connected, TcpClientStates.BCConnected
                HideProgress()
            Case Else
                HideProgress()
        End Select
    End Sub
    ''' <summary>
    ''' The button is hidden while connected or quit, and is also disabled during running phases.
    ''' Other states show and enable it, which undoes the disabling done in btRun_Click.
    ''' </summary>
    Private Sub SetRunButton(ByVal State As TcpClientStates)
        Select Case State
            Case TcpClientStates.Quit, TcpClientStates.Connected, TcpClientStates.BCConnected
                btRun.Visible = False
            Case TcpClientStates.Initializing, TcpClientStates.Initialized, TcpClientStates.Connecting, TcpClientStates.BCConnecting
                btRun.Enabled = False
                btRun.Visible = False
            Case Else
                btRun.Visible = True
                btRun.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Yellow for running phases, green for connected ones, and red for everything else, including
    ''' Empty and Error.
    ''' </summary>
    Private Sub SetLightButton(ByVal State As TcpClientStates)
        Select Case State
            Case TcpClientStates.Initializing, TcpClientStates.Initialized, TcpClientStates.Connecting, TcpClientStates.BCConnecting
                lbLightImage.Image = Global.My.Resources.AmpelYel24
            Case TcpClientStates.Connected, TcpClientStates.BCConnected
                lbLightImage.Image = Global.My.Resources.AmpelGreen24
            Case Else
                lbLightImage.Image = Global.My.Resources.AmpelRed24
        End Select
    End Sub
    ''' <summary>
    ''' The bar is hidden only if it exists, and any exception raised while hiding it is swallowed.
    ''' </summary>
    Private Sub HideProgress()
        Try
            If Me.ProgressBar1 Is Nothing = False Then : Me.ProgressBar1.Visible = False : End If
        Catch ex As Exception
        End Try
    End Sub
#End Region 'Private
#End Region 'ProgressBar, Run-, Settings- u. Lightbutton
#Region "Public Properties"
    Dim mImageConnecting As Image
    ''' <summary>
    ''' Listed under Appearance so the designer can replace the image.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property ImageConnecting() As Image
        Get
            ' The built-in image is used while none is set, so assigning Nothing restores the
            ' default on the next read.
            If mImageConnecting Is Nothing Then
                mImageConnecting = Global.My.Resources.TcpConnecting24
            End If
            Return mImageConnecting
        End Get
        Set(ByVal value As Image)
            mImageConnecting = value
        End Set
    End Property
    Dim mImageConnected As Image
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property ImageConnected() As Image
        Get
            If mImageConnected Is Nothing Then
                mImageConnected = Global.My.Resources.TcpConnected24
            End If
            Return mImageConnected
        End Get
        Set(ByVal value As Image)
            mImageConnected = value
        End Set
    End Property
    Dim mImageBCConnecting As Image
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property ImageBCConnecting() As Image
        Get
            ' Defaults to the same resource as ImageConnecting unless set separately.
            If mImageBCConnecting Is Nothing Then
                mImageBCConnecting = Global.My.Resources.TcpConnecting24
            End If
            Return mImageBCConnecting
        End Get
        Set(ByVal value As Image)
            mImageBCConnecting = value
        End Set
    End Property
    Dim mImageBCConnected As Image
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property ImageBCConnected() As Image
        Get
            ' Defaults to the same resource as ImageConnected unless set separately.
            If mImageBCConnected Is Nothing Then
                mImageBCConnected = Global.My.Resources.TcpConnected24
            End If
            Return mImageBCConnected
        End Get
        Set(ByVal value As Image)
            mImageBCConnected = value
        End Set
    End Property
#End Region 'Public Properties
#Region "Events"
    ''' <summary>
    ''' Raised only by the settings button, and the bar does nothing else with that click.
    ''' </summary>
    Public Event TcpSettingsClicked(ByVal sender As Object, ByVal e As EventArgs)
#End Region 'Events
#Region "Übernahme, da es sonst kein Update gibt, "
    ''' <summary>
    ''' Initialized is ignored here just as in SetState. Other states, including those without a
    ''' dedicated event, reach SetState through this handler.
    ''' </summary>
    Private Sub TcpClient_StateChanged(ByVal Sender As Object, ByVal e As TcpClientStateEventArgs) Handles TcpClient.StateChanged
        If e.State = TcpClientStates.Initialized Then
            Return
        End If
        Dim mText As String
        mText = e.StateText
        lbText.Text = mText
        SetState(e.State)
    End Sub
#End Region 'Übername Da es sonst kein Update gibt
#Region "Button Handling"
    Private Sub btRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRun.Click
        ' Without an attached client the click is ignored.
        If TcpClient Is Nothing Then Return
        TcpClient.ReStart()
        ' The button stays disabled until a state that SetRunButton treats as idle enables it
        ' again, which blocks repeated restarts.
        btRun.Enabled = False
    End Sub
    Private Sub btSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSettings.Click
        RaiseEvent TcpSettingsClicked(Me, e)
    End Sub
#End Region 'Button Handling
End Class
End Namespace
