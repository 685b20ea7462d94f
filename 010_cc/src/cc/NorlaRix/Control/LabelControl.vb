' Wraps one inner Label in a UserControl so that it can be used through IPanelControl and
' IChangeableControl like an editing field. Most properties keep a private copy and pass the value
' on to the inner Label, while Value reads the Label's text directly. Label is created by
' InitializeComponent, so the constructor hooks the mouse-enter forwarding only after that call.
' Fill, Clear, Quit, DoAfterChange and SetSaved do nothing here, and the editor and label views
' both return the same Label.
Imports System.ComponentModel

Namespace cc.NorlaRix.Control
<DefaultEvent("AfterValueChange")> _
Public Class LabelControl : Inherits UserControl : Implements IPanelControl

#Region "IPanel"
    ''' <summary>
    ''' Overridable with an empty body, so a derived class can add loading behaviour without
    ''' changing what a caller does.
    ''' </summary>
    Public Overridable Sub Fill() Implements IPanelControl.Fill
    End Sub
    Public Overridable Sub Clear() Implements IPanelControl.Clear
    End Sub
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overridable Property Value() As String Implements IPanelControl.Value
        Get
            Return Label.Text
        End Get
        Set(ByVal value As String)
            Label.Text = value
        End Set
    End Property
    Public Sub Quit() Implements IPanelControl.Quit
    End Sub
    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements IPanelControl.Control
        Get
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' The stored width and Label.Width can drift apart if Label is resized directly; the getter
    ''' returns only the stored copy.
    ''' </summary>
    Public Property LabelWidth() As Integer Implements IPanelControl.LabelWidth
        Get
            Return mLabelWidth
        End Get
        Set(ByVal value As Integer)
            mLabelWidth = value
            Label.Width = value
        End Set
    End Property
    Private mLabelWidth As Integer
    ''' <summary>
    ''' Only stored; nothing in this control reads it to limit its layout.
    ''' </summary>
    Public Property MaxFieldWidth() As Integer Implements IPanelControl.MaxFieldWidth
        Get
            Return mMaxFieldWidth
        End Get
        Set(ByVal value As Integer)
            mMaxFieldWidth = value
        End Set
    End Property
    Private mMaxFieldWidth As Integer

    Private mLabelText As String = "LabelControl"
    ''' <summary>
    ''' Private, so it is reachable only through IPanelControl; it writes the same Label.Text as the
    ''' public Text, so whichever setter runs last decides the shown caption.
    ''' </summary>
    <Browsable(True), Category("Advanced")> Private Property IPanelControl_Text() As String Implements IPanelControl.Text
        Get
            Return mLabelText
        End Get
        Set(ByVal value As String)
            mLabelText = value
            Label.Text = value
        End Set
    End Property
    Private mText As String = String.Empty
    ''' <summary>
    ''' Shadows the inherited Text, so setting it changes the inner Label instead of the
    ''' UserControl's own text.
    ''' </summary>
    <Browsable(True), Category("Advanced")> Public Shadows Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
            Label.Text = value
        End Set
    End Property
    Public Property IsLabelBorder() As Boolean Implements IPanelControl.IsLabelBorder
        Get
            Return mIsLabelBorder
        End Get
        Set(ByVal value As Boolean)
            mIsLabelBorder = value
            label.IsLabelBorder = value
        End Set
    End Property
    Private mIsLabelBorder As Boolean = True
    ''' <summary>
    ''' The getter reads Label.IsBold, not mIsBold, so it reflects the Label even if the Label was
    ''' changed directly.
    ''' </summary>
    Public Property IsBold() As Boolean
        Get
            Return Label.IsBold
        End Get
        Set(ByVal value As Boolean)
            mIsBold = value
            Label.IsBold = value
            ' Replaces the control's own Font only when its bold state differs, which avoids
            ' creating a new Font on every set; setting False turns the style to Regular.
            If value AndAlso Not Font.Bold Then
                Font = New Font(Font, FontStyle.Bold)
            ElseIf Not value AndAlso Font.Bold Then
                Font = New Font(Font, FontStyle.Regular)
            End If
        End Set
    End Property
    Private mIsBold As Boolean
    ''' <summary>
    ''' Shadows ForeColor, so only the inner Label is recoloured while the UserControl keeps its
    ''' inherited colour.
    ''' </summary>
    <Browsable(True), Category("Advanced")> Public Shadows Property ForeColor() As Color
        Get
            Return mForeColor
        End Get
        Set(ByVal value As Color)
            mForeColor = value
            label.ForeColor = value
        End Set
    End Property
    Private mForeColor As Color = SystemColors.ControlText
    <Browsable(True), Category("Advanced")> Public Shadows Property TextAlignment() As StringAlignment Implements IPanelControl.TextAlignment
        Get
            Return mTextAlignment
        End Get
        Set(ByVal value As StringAlignment)
            mTextAlignment = value
            label.TextAlignment = value
        End Set
    End Property
    Private mTextAlignment As StringAlignment
    <Browsable(True), Category("Advanced")> Public Shadows Property TextLineAlignment() As StringAlignment Implements IPanelControl.TextLineAlignment
        Get
            Return mTextLineAlignment
        End Get
        Set(ByVal value As StringAlignment)
            mTextLineAlignment = value
            label.TextLineAlignment = value
        End Set
    End Property
    Private mTextLineAlignment As StringAlignment

    ''' <summary>
    ''' The Label covers the control's surface, so entering it would not otherwise raise this
    ''' control's MouseEnter; this handler raises it again on the UserControl.
    ''' </summary>
    Private Sub Controls_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
    End Sub
    Public ReadOnly Property EditorControl() As System.Windows.Forms.Control Implements IPanelControl.EditorControl
        Get
            Return Label
        End Get
    End Property

    Public ReadOnly Property LabelControl() As System.Windows.Forms.Control Implements IPanelControl.LabelControl
        Get
            Return Label
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler Label.MouseEnter, AddressOf Controls_MouseEnter
    End Sub
#End Region

#Region "IChangeableControl"
    Public Event AfterChange As IChangeableControl.AfterChangeEventHandler Implements IChangeableControl.AfterChange

    Public Event AfterValueChange As IChangeableControl.AfterValueChangeEventHandler Implements IChangeableControl.AfterValueChange

    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
    End Sub
    ''' <summary>
    ''' The getter has no Return, so it yields the Boolean default False, and the control never
    ''' reports a pending change.
    ''' </summary>
    Public ReadOnly Property IsChanged() As Boolean Implements IChangeableControl.IsChanged
        Get
        End Get
    End Property
    Public Sub SetSaved() Implements IChangeableControl.SetSaved
    End Sub
#End Region

End Class
End Namespace
