Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' Text box with the DotNetBar buttons (clear, custom, drop-down). Value is the text; a user edit
''' marks the field changed until SetSaved, while writes under OnSet do not. With IsEditable the
''' drop-down button edits the autocomplete values.
''' </summary>
<DefaultEvent("AfterValueChange")> _
Public Class TextField
    Inherits DevComponents.DotNetBar.Controls.TextBoxDropDown
    Implements IChangeableControl

    Protected OnSet As Boolean

    Public Sub New()
        MyBase.New()
        ButtonDropDown.Visible = False
        AddHandler TextBox.TextChanged, AddressOf TextBox_TextChanged
        AddHandler TextBox.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextBox.GotFocus, Sub(sender, e) OnGotFocus(e)
        AddHandler TextBox.LostFocus, Sub(sender, e) OnLostFocus(e)
    End Sub

    Public Overridable Sub Fill()
    End Sub

    Public Overridable Sub Clear()
        TextBox.Clear()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Value() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Dim WasSet As Boolean = OnSet
            OnSet = True : Text = value : OnSet = WasSet
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Text.Trim = ""
        End Get
    End Property

    ''' <summary>Characters the field accepts; empty accepts all.</summary>
    <Browsable(True), Category("Advanced")> Public Property AllowedChars() As String

    <Browsable(True), Category("Advanced")> Public Property IsTouchMode() As Boolean

    <Browsable(True), Category("Advanced")> _
    Public Property IsReadOnly() As Boolean
        Get
            Return [ReadOnly]
        End Get
        Set(ByVal value As Boolean)
            [ReadOnly] = value
            ButtonClear.Enabled = Not value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsMultiLine() As Boolean
        Get
            Return TextBox.Multiline
        End Get
        Set(ByVal value As Boolean)
            TextBox.Multiline = value
            TextBox.AcceptsReturn = value
            If value Then TextBox.ScrollBars = ScrollBars.Vertical
        End Set
    End Property

    Private mIsEditable As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsEditable() As Boolean
        Get
            Return mIsEditable
        End Get
        Set(ByVal value As Boolean)
            mIsEditable = value
            ButtonDropDown.Visible = value
        End Set
    End Property

    Private mIsFontBold As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsFontBold() As Boolean
        Get
            Return mIsFontBold
        End Get
        Set(ByVal value As Boolean)
            mIsFontBold = value
            My.ControlMaster.SetFontBold(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' With IsEditable and no drop-down control, the drop-down button edits the autocomplete list.
    ''' </summary>
    Protected Overrides Sub OnDropDown()
        If IsEditable AndAlso DropDownControl Is Nothing Then
            If AutoCompleteCustomSource Is Nothing Then AutoCompleteCustomSource = New AutoCompleteStringCollection
            Dim Form As New InputMultiLineForm
            Form.Name = Name
            If Form.EditAutoCompleteValues(AutoCompleteCustomSource) IsNot Nothing Then
                AutoCompleteMode = AutoCompleteMode.SuggestAppend
                AutoCompleteSource = AutoCompleteSource.CustomSource
            End If
        Else
            MyBase.OnDropDown()
        End If
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        TextBox.BackColor = BackColor
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If AllowedChars > "" AndAlso Not Char.IsControl(e.KeyChar) AndAlso AllowedChars.IndexOf(e.KeyChar) < 0 Then e.Handled = True
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        DoChange(True)
        RaiseEvent AfterTextChange(Me, e)
        RaiseEvent AfterValueChange(Me, e)
    End Sub

    Public Event AfterTextChange(ByVal sender As Object, ByVal e As EventArgs)

#Region "IChangeableControl"
    Public Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Implements IChangeableControl.AfterChange
    Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs) Implements IChangeableControl.AfterValueChange

    ''' <summary>
    ''' Writes made under OnSet do not mark the field; AfterChange is raised when the flag flips.
    ''' </summary>
    Protected Sub DoChange(ByVal Value As Boolean)
        If OnSet Then Exit Sub
        If mIsChanged <> Value Then
            mIsChanged = Value
            DoAfterChange()
        End If
    End Sub
    Private mIsChanged As Boolean
    <Browsable(False)> _
    Public ReadOnly Property IsChanged() As Boolean Implements IChangeableControl.IsChanged
        Get
            Return mIsChanged
        End Get
    End Property
    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
        RaiseEvent AfterChange(Me, New ChangeEventArgs(IsChanged))
    End Sub
    Public Sub SetSaved() Implements IChangeableControl.SetSaved
        DoChange(False)
    End Sub
#End Region

End Class
End Namespace
