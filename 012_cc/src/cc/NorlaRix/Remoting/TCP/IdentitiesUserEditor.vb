Namespace cc.NorlaRix.Remoting.TCP
  ''' <summary>
  ''' The logged-in users to choose from and the text of a message for them; Send hands the
  ''' message to the chosen users through the ApplicationClient.
  ''' </summary>
  Public Class IdentitiesUserEditor
    Inherits System.Windows.Forms.UserControl

    Private ApplicationClient As ApplicationClient
    Friend WithEvents IdentitiesSelector1 As New IdentitiesSelector
    Friend WithEvents LabelMessage As New System.Windows.Forms.Label
    Friend WithEvents TextMessage As New System.Windows.Forms.TextBox
    Friend WithEvents bSend As New System.Windows.Forms.Button

    Public Sub New()
      IdentitiesSelector1.IsSelectable = True
      IdentitiesSelector1.Dock = DockStyle.Fill
      LabelMessage.Dock = DockStyle.Top
      LabelMessage.Height = 18
      TextMessage.Multiline = True
      TextMessage.Dock = DockStyle.Fill
      bSend.Dock = DockStyle.Right
      bSend.Width = 96
      Dim MessagePanel As New System.Windows.Forms.Panel With {.Dock = DockStyle.Bottom, .Height = 110}
      MessagePanel.Controls.AddRange(New System.Windows.Forms.Control() {TextMessage, bSend, LabelMessage})
      Me.Controls.AddRange(New System.Windows.Forms.Control() {IdentitiesSelector1, MessagePanel})
      Me.Size = New System.Drawing.Size(577, 402)
    End Sub

    Public Sub Fill()
      IdentitiesSelector1.Fill()
      LabelMessage.Text = cc.To.Language("Nachricht", "Messaggio", "Message")
      bSend.Text = cc.To.Language("Senden", "Invia", "Send")
    End Sub

    Public Sub SetData(ByVal ApplicationClient As ApplicationClient)
      Me.ApplicationClient = ApplicationClient
      IdentitiesSelector1.SetData(ApplicationClient)
    End Sub

    ''' <summary>
    ''' The typed text as a message of this client's identity.
    ''' </summary>
    Public Function GetMessage() As Message
      Return New Message(ApplicationClient.Identity, MessageTypes.Message, TextMessage.Text)
    End Function

    ''' <summary>
    ''' True when a user is chosen and a text typed.
    ''' </summary>
    Public Shadows Function Validate() As Boolean
      Return IdentitiesSelector1.HasSelection AndAlso TextMessage.Text.Trim > ""
    End Function

    ''' <summary>
    ''' The chosen users' names and the message.
    ''' </summary>
    Public Function GetData() As IdentitiesMessageBeforeEventArgs
      Dim Names As New IdentityNames
      For Each Identity As Identity In IdentitiesSelector1.SelectedIdentities
        Names.Add(Identity.Name)
      Next
      Return New IdentitiesMessageBeforeEventArgs(Names, GetMessage())
    End Function

    Private Sub bSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSend.Click
      If Validate() Then
        Dim Args As IdentitiesMessageBeforeEventArgs = GetData()
        Dim Result As TcpResult = ApplicationClient.SetData(Args.Recepients, New TcpData(TcpDataTypes.Message, Args.Message))
        If Result.Type = TcpResultTypes.Ok Then
          TextMessage.Text = ""
          RaiseEvent AfterSendMessage(Me, Args)
        Else
          ApplicationClient.ShowResult(Result)
        End If
      End If
    End Sub

    Public Event AfterSendMessage(ByVal sender As Object, ByVal e As IdentitiesMessageEventArgs)

  End Class
End Namespace
