Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' A labelled text field: the caption (Text, also LabelText) on the left, LabelWidth wide, or on
''' top, and a TextField beside it. LabelWidth 0 hides the caption. Value is the field's text.
''' </summary>
<DefaultEvent("AfterValueChange")> _
Public Class TextControl
    Inherits UserControl
    Implements IPanelControl, IValidationControl

    Public ReadOnly Label As New LabelField
    Private WithEvents mTextField As New TextField
    Protected mValidation As Validation

    Public Sub New()
        Label.Text = "Text"
        Label.IsLabelBorder = True
        Label.TextLineAlignment = StringAlignment.Center
        mTextField.Dock = DockStyle.Fill
        Controls.Add(mTextField)
        Controls.Add(Label)
        Size = New Size(200, 20)
        LayoutFields()
    End Sub

    Public ReadOnly Property TextField() As TextField
        Get
            Return mTextField
        End Get
    End Property

    Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return mTextField.TextBox
        End Get
    End Property

#Region "IPanelControl"
    Public Overridable Sub Fill() Implements IPanelControl.Fill
    End Sub

    Public Overridable Sub Clear() Implements IPanelControl.Clear
        mTextField.Value = String.Empty
    End Sub

    Public Sub Quit() Implements IPanelControl.Quit
        Dispose()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Value() As String Implements IPanelControl.Value
        Get
            Return mTextField.Value
        End Get
        Set(ByVal value As String)
            mTextField.Value = value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return mTextField.IsEmpty
        End Get
    End Property

    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements IPanelControl.Control
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property EditorControl() As System.Windows.Forms.Control Implements IPanelControl.EditorControl
        Get
            Return mTextField
        End Get
    End Property

    Public ReadOnly Property LabelControl() As System.Windows.Forms.Control Implements IPanelControl.LabelControl
        Get
            Return Label
        End Get
    End Property

    ''' <summary>The caption.</summary>
    <Browsable(True), Category("Advanced"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String Implements IPanelControl.Text
        Get
            Return Label.Text
        End Get
        Set(ByVal value As String)
            Label.Text = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property LabelText() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    Private mLabelWidth As Integer = 80
    <Browsable(True), Category("Advanced")> _
    Public Property LabelWidth() As Integer Implements IPanelControl.LabelWidth
        Get
            Return mLabelWidth
        End Get
        Set(ByVal value As Integer)
            mLabelWidth = value
            LayoutFields()
        End Set
    End Property

    Private mMaxFieldWidth As Integer
    ''' <summary>The widest the field grows; 0 lets it fill the control.</summary>
    <Browsable(True), Category("Advanced")> _
    Public Property MaxFieldWidth() As Integer Implements IPanelControl.MaxFieldWidth
        Get
            Return mMaxFieldWidth
        End Get
        Set(ByVal value As Integer)
            mMaxFieldWidth = value
            LayoutFields()
        End Set
    End Property

    Private mIsLabelOnTop As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsLabelOnTop() As Boolean
        Get
            Return mIsLabelOnTop
        End Get
        Set(ByVal value As Boolean)
            mIsLabelOnTop = value
            LayoutFields()
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsLabelBorder() As Boolean Implements IPanelControl.IsLabelBorder
        Get
            Return Label.IsLabelBorder
        End Get
        Set(ByVal value As Boolean)
            Label.IsLabelBorder = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property TextAlignment() As StringAlignment Implements IPanelControl.TextAlignment
        Get
            Return Label.TextAlignment
        End Get
        Set(ByVal value As StringAlignment)
            Label.TextAlignment = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property TextLineAlignment() As StringAlignment Implements IPanelControl.TextLineAlignment
        Get
            Return Label.TextLineAlignment
        End Get
        Set(ByVal value As StringAlignment)
            Label.TextLineAlignment = value
        End Set
    End Property
#End Region

#Region "Field settings"
    <Browsable(True), Category("Advanced")> _
    Public Property IsBold() As Boolean
        Get
            Return Label.IsBold
        End Get
        Set(ByVal value As Boolean)
            Label.IsBold = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsFieldBold() As Boolean
        Get
            Return mTextField.IsFontBold
        End Get
        Set(ByVal value As Boolean)
            mTextField.IsFontBold = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsReadOnly() As Boolean
        Get
            Return mTextField.IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            mTextField.IsReadOnly = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsUpper() As Boolean
        Get
            Return TextBox.CharacterCasing = CharacterCasing.Upper
        End Get
        Set(ByVal value As Boolean)
            TextBox.CharacterCasing = If(value, CharacterCasing.Upper, CharacterCasing.Normal)
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsClearButton() As Boolean
        Get
            Return mTextField.ButtonClear.Visible
        End Get
        Set(ByVal value As Boolean)
            mTextField.ButtonClear.Visible = value
        End Set
    End Property

    ''' <summary>Whether the clear button may empty the field.</summary>
    <Browsable(True), Category("Advanced")> _
    Public Property IsClearable() As Boolean
        Get
            Return mTextField.ButtonClear.Enabled
        End Get
        Set(ByVal value As Boolean)
            mTextField.ButtonClear.Enabled = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsFocusHighlightEnabled() As Boolean
        Get
            Return mTextField.FocusHighlightEnabled
        End Get
        Set(ByVal value As Boolean)
            mTextField.FocusHighlightEnabled = value
        End Set
    End Property

    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsPinEnabled() As Boolean

    <Browsable(True), Category("Advanced")> _
    Public Property AllowedChars() As String
        Get
            Return mTextField.AllowedChars
        End Get
        Set(ByVal value As String)
            mTextField.AllowedChars = value
        End Set
    End Property

    ''' <summary>The longest text; 0 leaves it unlimited.</summary>
    <Browsable(True), Category("Advanced")> _
    Public Property MaxTextLen() As Integer
        Get
            Return TextBox.MaxLength
        End Get
        Set(ByVal value As Integer)
            TextBox.MaxLength = If(value > 0, value, 32767)
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property WatermarkText() As String
        Get
            Return mTextField.WatermarkText
        End Get
        Set(ByVal value As String)
            mTextField.WatermarkText = value
        End Set
    End Property
#End Region

    Private Sub LayoutFields()
        Label.Visible = mLabelWidth > 0 OrElse mIsLabelOnTop
        If mIsLabelOnTop Then
            Label.Dock = DockStyle.Top
            Label.Height = 18
        Else
            Label.Dock = DockStyle.Left
            Label.Width = mLabelWidth
        End If
        If mMaxFieldWidth > 0 AndAlso ClientSize.Width - If(Label.Visible AndAlso Not mIsLabelOnTop, mLabelWidth, 0) > mMaxFieldWidth Then
            mTextField.Dock = If(mIsLabelOnTop, DockStyle.Fill, DockStyle.Left)
            mTextField.Width = mMaxFieldWidth
        Else
            mTextField.Dock = DockStyle.Fill
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutFields()
    End Sub

    ''' <summary>
    ''' Starts this control's validation afresh; the Special controls add their checks to it.
    ''' </summary>
    Public Overridable Function AddErrors(ByVal Parent As Validation) As Validation Implements IValidationControl.AddErrors
        mValidation = Nothing
        Return mValidation
    End Function

    Private Sub mTextField_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mTextField.GotFocus
        OnGotFocus(e)
    End Sub

    Private Sub mTextField_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mTextField.LostFocus
        OnLostFocus(e)
    End Sub

#Region "IChangeableControl"
    Public Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Implements IChangeableControl.AfterChange
    Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs) Implements IChangeableControl.AfterValueChange

    Private Sub mTextField_AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Handles mTextField.AfterChange
        RaiseEvent AfterChange(Me, e)
    End Sub
    Private Sub mTextField_AfterValueChange(ByVal sender As Object, ByVal e As EventArgs) Handles mTextField.AfterValueChange
        RaiseEvent AfterValueChange(Me, e)
    End Sub
    <Browsable(False)> _
    Public ReadOnly Property IsChanged() As Boolean Implements IChangeableControl.IsChanged
        Get
            Return mTextField.IsChanged
        End Get
    End Property
    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
        mTextField.DoAfterChange()
    End Sub
    Public Sub SetSaved() Implements IChangeableControl.SetSaved
        mTextField.SetSaved()
    End Sub
#End Region

End Class

''' <summary>
''' A TextControl over several lines.
''' </summary>
Public Class MultiLineControl
    Inherits TextControl

    Public Sub New()
        TextField.IsMultiLine = True
        Size = New Size(200, 60)
    End Sub

    <Browsable(True), Category("Advanced")> _
    Public Property Scrollbars() As ScrollBars
        Get
            Return TextBox.ScrollBars
        End Get
        Set(ByVal value As ScrollBars)
            TextBox.ScrollBars = value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Lines() As String()
        Get
            Return TextBox.Lines
        End Get
    End Property
End Class
End Namespace
