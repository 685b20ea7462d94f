' Wraps an IdentitiesSelector control in a dialog and passes its members through to callers. Fill
' sets the form's icon, title and button caption and then fills the selector, while SetData hands
' the ApplicationClient to the selector. The selectable flag, selection state and selected
' identities are read from, or written to, the selector directly. The selector's check, uncheck
' and selection-change events are raised again with the form as sender.
Namespace cc.NorlaRix.Remoting.TCP
Public Class IdentitiesForm

    Public Sub Fill()
        Me.Icon = Global.My.Resources.UsersIcon
        Me.Text = cc.To.Language("Anwender", "Utente", "User")
        Cancel_Button.Text = My.Texts.Close

        IdentitiesSelector1.Fill()
    End Sub

    Public Sub SetData(ApplicationClient As ApplicationClient)
        IdentitiesSelector1.SetData(ApplicationClient)
    End Sub

    ''' <summary>
    ''' These attributes make the property appear under Behavior in the designer's property grid.
    ''' </summary>
    <System.ComponentModel.Category("Behavior")> _
<System.ComponentModel.Browsable(True)> _
    Public Property IsSelectable() As Boolean
        Get
            Return IdentitiesSelector1.IsSelectable
        End Get
        Set(ByVal value As Boolean)
            IdentitiesSelector1.IsSelectable = value
        End Set
    End Property

    Public ReadOnly Property HasSelection As Boolean
        Get
            Return IdentitiesSelector1.HasSelection
        End Get
    End Property

    Public ReadOnly Property SelectedIdentities As Identities
        Get
            Return IdentitiesSelector1.SelectedIdentities
        End Get
    End Property

    Public Delegate Sub AfterIdentyCheckEventHandler(sender As Object, e As IdentityEventArgs)
    Public Event AfterIdentyCheck As AfterIdentyCheckEventHandler

    Public Delegate Sub AfterIdentyUncheckEventHandler(sender As Object, e As IdentityEventArgs)
    Public Event AfterIdentyUncheck As AfterIdentyUncheckEventHandler

    Public Delegate Sub AfterSelectionChangeEventHandler(sender As Object, e As EventArgs)
    Public Event AfterSelectionChange As AfterSelectionChangeEventHandler

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' A ShowDialog caller receives Cancel as the result, and Close also ends the form when it
        ' is shown without ShowDialog.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub IdentitiesSelector1_AfterIdentyCheck(sender As Object, e As IdentityEventArgs) Handles IdentitiesSelector1.AfterIdentyCheck
        ' Passes the selector's event args on unchanged, with the form as sender, so handlers
        ' never see the inner control.
        RaiseEvent AfterIdentyCheck(Me, e)
    End Sub

    Private Sub IdentitiesSelector1_AfterIdentyUncheck(sender As Object, e As IdentityEventArgs) Handles IdentitiesSelector1.AfterIdentyUncheck
        RaiseEvent AfterIdentyUncheck(Me, e)
    End Sub

    Private Sub IdentitiesSelector1_AfterSelectionChange(sender As Object, e As EventArgs) Handles IdentitiesSelector1.AfterSelectionChange
        RaiseEvent AfterSelectionChange(Me, e)
    End Sub
End Class
End Namespace
