' A fixed 18-pixel label that shows a traffic-light icon for a connection. Client states are first
' mapped to a connection state by TcpMaster, and that state selects a green, yellow or red image.
Imports System.Drawing
Namespace cc.NorlaRix.Remoting.TCP
Public Class TcpBarLabel
    Inherits Label
    Public Sub New()
        Image = Global.My.Resources.AmpelRed16
        ImageAlign = ContentAlignment.MiddleLeft
        Name = "TcpPanel"
        Size = New Size(18, 18)
        AutoSize = False
        Text = ""
    End Sub
    Dim LastState As ConnectionStates
    Public Sub DoState(ByVal Value As TcpClientStates)
        Dim State As ConnectionStates
        State = TcpMaster.GetConnectionStateOf(Value)
        DoState(State)
    End Sub
    Public Sub DoState(ByVal Value As ConnectionStates)
        ' Unchanged states are skipped. LastState starts at the enum's zero value, so a first call
        ' with that value keeps the initial red image.
        If Value = LastState Then Return
        Select Case Value
            Case ConnectionStates.Connected
                Image = Global.My.Resources.ampelgreen16
            Case ConnectionStates.Connecting
                Image = Global.My.Resources.ampelyel16
            Case Else
                Image = Global.My.Resources.ampelred16
        End Select
        LastState = Value
    End Sub

End Class
End Namespace
