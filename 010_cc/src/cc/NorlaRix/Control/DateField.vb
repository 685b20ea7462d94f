Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' Date input over the DotNetBar DateTimeInput, the base of FastDateField. TextBox1 is the text box
''' the subclass filters; text written through Text is read as the value when it is a date, and an
''' emptied box empties the value.
''' </summary>
<DefaultEvent("AfterValueChange")> _
Public Class DateField
    Inherits DevComponents.Editors.DateTimeAdv.DateTimeInput

    Protected WithEvents TextBox1 As System.Windows.Forms.TextBox
    Protected OnSet As Boolean
    Protected IsCRPressed As Boolean
    Protected onFormat As Boolean

    Public Sub New()
        MyBase.New()
        TextBox1 = TextBox
    End Sub

    Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return CType(GetFreeTextBox(), System.Windows.Forms.TextBox)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            If value = "" Then
                MyBase.Value = Date.MinValue
            ElseIf IsDate(value) Then
                MyBase.Value = CDate(value)
            End If
        End Set
    End Property

    ''' <summary>True while the box holds a valid date.</summary>
    <Browsable(False)> _
    Public ReadOnly Property HasDate() As Boolean
        Get
            Return IsDate(TextBox.Text)
        End Get
    End Property

    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsAutoCheck() As Boolean

    <Browsable(True), Category("Advanced")> _
    Public Property Alignment() As HorizontalAlignment
        Get
            Return TextBox.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            TextBox.TextAlign = value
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

    Public Sub ClosePopup()
        IsPopupCalendarOpen = False
    End Sub

    ''' <summary>
    ''' Called on every text change: an emptied box empties the value; AfterValueChange follows.
    ''' </summary>
    Protected Sub DoValueChanged()
        If TextBox.Text = "" AndAlso Not IsEmpty Then MyBase.Value = Date.MinValue
        RaiseEvent AfterValueChange(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        MyBase.OnValueChanged(e)
        RaiseEvent AfterValueChange(Me, e)
    End Sub

    Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs)
End Class
End Namespace
