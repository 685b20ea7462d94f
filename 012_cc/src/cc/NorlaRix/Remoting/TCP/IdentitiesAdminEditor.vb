' Provides an admin panel that sends messages, shutdown requests, shutdown clears and
' remote-assistance requests to the identities chosen in the embedded user editor, and keeps a
' list of saved shutdown texts for reuse. SetData must run first: it stores the client and its
' identity as sender, hands the client to the user editor and loads the saved texts. Each send
' button follows one path: validate the editor, raise a cancelable Before event, call the server
' only if the client is connected, then raise the After event. A lost connection and any exception
' both end in the same unreachable-server notice. Saved texts live in one lazily loaded DataBox
' persisted as XML under the ShutDownTexts layout value.
Namespace cc.NorlaRix.Remoting.TCP
	Public Class IdentitiesAdminEditor
		Inherits System.Windows.Forms.UserControl
#Region " Eigenschaften "
		''' <summary>
		''' Sender identity of every outgoing message, copied from the client in SetData.
		''' </summary>
		Private Owner As Identity
		Private ApplicationClient As ApplicationClient
		''' <summary>
		''' Cache behind Box(); stays Nothing until the first call.
		''' </summary>
		Private mBox As cc.NorlaRix.Data.DataBox
		''' <summary>
		''' Binding source for Listbox; the save and delete handlers keep it in step with the
		''' Messages sub-box.
		''' </summary>
		Dim MsgList As New System.ComponentModel.BindingList(Of Item)
#End Region
#Region " Methoden "
		Public Sub Fill()
			IdentitiesUserEditor1.Fill()
		End Sub
		Public Sub SetData(ByVal ApplicationClient As ApplicationClient)
			Me.ApplicationClient = ApplicationClient
			' The client must not be Nothing here, because its Identity is read at once.
			Me.Owner = Me.ApplicationClient.Identity
			Me.IdentitiesUserEditor1.SetData(ApplicationClient)
			FillMessages()
			' The designer leaves the buttons disabled until there is a client to send through.
			For Each Button As System.Windows.Forms.Button In New System.Windows.Forms.Button() {bDownMsg, bShutDown, bClearShutdown, bRemote, bSaveMsg, bDeleteMsg}
				Button.Enabled = True
			Next
		End Sub
#End Region
#Region " Initialisieren "
		Public Sub New()

			'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
			InitializeComponent()

			'Fügen Sie die Initialisierung nach dem InitializeComponent()-Aufruf hinzu.

		End Sub


#End Region
#Region " Box "
		''' <summary>
		''' Reads the stored XML only on the first call and then returns the same instance, so edits
		''' accumulate in memory and each save writes the whole tree back.
		''' </summary>
		Private Function Box() As cc.NorlaRix.Data.DataBox
			If mBox Is Nothing Then
				mBox = New cc.NorlaRix.Data.DataBox
				' Nothing is saved before the first text: an empty value would not parse.
				Dim Xml As String = My.LayoutMaster.TextValue("ShutDownTexts")
				If Xml > "" Then mBox.FromXml(Xml)
			End If
			Return mBox
		End Function
		Private Function MessagesBox() As cc.NorlaRix.Data.DataBox
			Return Box.Box("Messages")
		End Function
		Private Sub FillMessages()
			' The list box is unbound while the list is rebuilt and bound again afterwards.
			Listbox.DataSource = Nothing
			MsgList.Clear()
			For Each MessageEntry As cc.NorlaRix.Data.DataBox In MessagesBox.Boxes
				Dim Name As String = MessageEntry.TextValue("Name")
				Dim Text As String = MessageEntry.TextValue("Text")
				Dim Rtf As String = MessageEntry.TextValue("Rtf")
				Dim item As New Item(Name, Text, Rtf)
				MsgList.Add(item)
			Next
			' Items display their Text, not their Name, through ListText.
			Listbox.DisplayMember = "ListText"
			Listbox.DataSource = MsgList
		End Sub
		Private Sub bSaveMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSaveMsg.Click
			Dim Msg As Message = Me.IdentitiesUserEditor1.GetMessage()
			' Nothing is stored when the message text or the entered name is empty; a cancelled
			' InputBox returns an empty string, so cancelling also stores nothing.
			If Msg.Text > "" Then
				Dim name As String = InputBox("Enter a name", "Shutdown Texts")
				If name > "" Then
					Dim bx As cc.NorlaRix.Data.DataBox = MessagesBox.NewBox("Message")
					bx.TextValue("Name") = name
					bx.TextValue("Text") = Msg.Text
					' The whole box is serialized and saved, not only the new entry.
					My.LayoutMaster.TextValue("ShutDownTexts") = Box.ToXml
					Dim Item As New Item(name, Msg.Text, "")
					MsgList.Add(Item)
				End If
			End If
		End Sub
		Private Sub bDeleteMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDeleteMsg.Click
			For Each m As cc.NorlaRix.Data.DataBox In MessagesBox.Boxes
				' Entries are matched on the displayed text, which is the Text of the selected
				' item; if no entry matches, nothing changes.
				If m.TextValue("Text") = Listbox.Text Then
					MessagesBox.Boxes.Remove(m)
					My.LayoutMaster.TextValue("ShutDownTexts") = Box.ToXml
					MsgList.RemoveAt(Listbox.SelectedIndex)
					' Returning right after the removal stops the For Each from going on over a
					' collection that has just changed.
					Return
				End If
			Next
		End Sub
		Private Sub bDownMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDownMsg.Click
			If IdentitiesUserEditor1.Validate() Then
				Dim Iea As IdentitiesMessageBeforeEventArgs = IdentitiesUserEditor1.GetData()
				' The editor's text is rewrapped as a DownMessage from Owner, keeping the editor's
				' recipients, so BeforeDownMessage handlers see the rebuilt message and can set
				' Cancel.
				Dim Msg As Message = New Message(Owner, MessageTypes.DownMessage, Iea.Message.Text)
				Iea = New IdentitiesMessageBeforeEventArgs(Iea.Recepients, Msg)
				RaiseEvent BeforeDownMessage(Me, Iea)
				If Not Iea.Cancel Then
					Try
						If Me.ApplicationClient.IsConnected Then
							Me.ApplicationClient.Server.DownMessage(Iea.Message)
							RaiseEvent AfterDownMessage(Me, Iea)
						Else
							doDisConnMsg()
						End If
					Catch ex As Exception
						doDisConnMsg()
					End Try
				End If
			End If
		End Sub
		Private Sub bShutDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bShutDown.Click
			If IdentitiesUserEditor1.Validate() Then
				Dim Iea As IdentitiesMessageBeforeEventArgs = IdentitiesUserEditor1.GetData()
				' Same flow as the down message, but the message is typed ShutDown and goes
				' through Server.ShutDown.
				Dim Msg As Message = New Message(Owner, MessageTypes.ShutDown, Iea.Message.Text)
				Iea = New IdentitiesMessageBeforeEventArgs(Iea.Recepients, Msg)
				RaiseEvent BeforeShutDown(Me, Iea)
				If Not Iea.Cancel Then
					Try
						If Me.ApplicationClient.IsConnected Then
							Me.ApplicationClient.Server.ShutDown(Iea.Message)
							RaiseEvent AfterShutDown(Me, Iea)
						Else
							doDisConnMsg()
						End If
					Catch ex As Exception
						doDisConnMsg()
					End Try
				End If
			End If
		End Sub
		Private Sub bClearShutdown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bClearShutdown.Click
			If IdentitiesUserEditor1.Validate() Then
				' The editor is still validated, but no recipients or text are taken, because the
				' clear call has no arguments.
				Dim Iea As BeforeEventArgs = New BeforeEventArgs()
				RaiseEvent BeforeClearShutDown(Me, Iea)
				If Not Iea.Cancel Then
					Try
						If Me.ApplicationClient.IsConnected Then
							Me.ApplicationClient.Server.ClearShutDown()
							RaiseEvent AfterClearShutDown(Me, Iea)
						Else
							doDisConnMsg()
						End If
					Catch ex As Exception
						doDisConnMsg()
					End Try
				End If
			End If
		End Sub
		Private Sub bRemote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bRemote.Click
			If IdentitiesUserEditor1.Validate() Then
				' Only the first selected recipient receives the remote-assistance request.
				Dim recepient As String = IdentitiesUserEditor1.GetData.Recepients(0)
				Dim Iea As IdentityNameBeforeEventArgs = New IdentityNameBeforeEventArgs(recepient)
				RaiseEvent BeforeRemoteSupport(Me, Iea)
				If Not Iea.Cancel Then
					Try
						If Me.ApplicationClient.IsConnected Then
							Me.ApplicationClient.SendRemoteAssistance(recepient)
							RaiseEvent AfterRemoteSupport(Me, Iea)
						Else
							doDisConnMsg()
						End If
					Catch ex As Exception
						doDisConnMsg()
					End Try
				End If
			End If
		End Sub
		Private Sub doDisConnMsg()
			' Picks the notice from three language variants; it covers both a disconnected client
			' and any exception from the server call.
			Dim msg As String = cc.To.Language("Der Server ist nicht erreichbar", "Il server non è raggiungibile", "The server is not reachable")
			cc.Do.Msg(msg)
		End Sub
#End Region
#Region " Events "
		''' <summary>
		''' List entry for a saved text; ListText exposes only Text, while Name and Rtf are held but
		''' not read within this class.
		''' </summary>
		Public Class Item
			Private Name As String
			Private Rtf As String
			Private Text As String
			Sub New(ByVal Name As String, ByVal Text As String, ByVal Rtf As String)
				Me.Name = Name
				Me.Text = Text
				Me.Rtf = Rtf
			End Sub
			ReadOnly Property ListText As String
				Get
					Return Text
				End Get
			End Property
		End Class
		''' <summary>
		''' Each Before event's arguments carry Cancel, which the matching handler checks before
		''' contacting the server; the After event fires only when the call returns without an
		''' exception.
		''' </summary>
		Public Event BeforeDownMessage(ByVal sender As Object, ByVal e As IdentitiesMessageBeforeEventArgs)
		Public Event AfterDownMessage(ByVal sender As Object, ByVal e As IdentitiesMessageEventArgs)
		Public Event BeforeShutDown(ByVal sender As Object, ByVal e As IdentitiesMessageBeforeEventArgs)
		Public Event AfterShutDown(ByVal sender As Object, ByVal e As IdentitiesMessageEventArgs)
		Public Event BeforeClearShutDown(ByVal sender As Object, ByVal e As BeforeEventArgs)
		Public Event AfterClearShutDown(ByVal sender As Object, ByVal e As EventArgs)
		Public Event BeforeRemoteSupport(ByVal sender As Object, ByVal e As IdentityNameBeforeEventArgs)
		Public Event AfterRemoteSupport(ByVal sender As Object, ByVal e As IdentityNameEventArgs)
#End Region
	End Class
End Namespace
