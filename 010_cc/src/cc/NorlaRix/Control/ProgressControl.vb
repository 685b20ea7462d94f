Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' Labelled progress bar bound to a Progression (its steps, text and break button); a second bar
''' shows Progression2, one Progression2Relative-th of the size, below (IsVertical) or beside the
''' first. The break button stops the progression and raises AfterBreakClick.
''' </summary>
Public Class ProgressControl
    Inherits UserControl

    Public ReadOnly Label As New LabelField
    Public ReadOnly lbText As New Label
    Public ReadOnly ProgressBar1 As New ProgressBar
    Public ReadOnly ProgressBar2 As New ProgressBar
    Public WithEvents bBreak As New DevComponents.DotNetBar.ButtonX
    Private ReadOnly BarPanel As New Panel

    Public Sub New()
        Label.Text = "Progression"
        Label.Dock = DockStyle.Left
        lbText.Dock = DockStyle.Top
        lbText.Height = 16
        lbText.Visible = False
        bBreak.Dock = DockStyle.Right
        bBreak.Width = 24
        bBreak.Image = Global.My.Resources.Resources.close24i
        ProgressBar1.Dock = DockStyle.Fill
        ProgressBar2.Visible = False
        BarPanel.Dock = DockStyle.Fill
        BarPanel.Controls.Add(ProgressBar1)
        BarPanel.Controls.Add(ProgressBar2)
        Controls.Add(BarPanel)
        Controls.Add(bBreak)
        Controls.Add(lbText)
        Controls.Add(Label)
        Size = New Size(300, 20)
        LabelWidth = 90
    End Sub

    Private WithEvents mProgression As Execution.Progression
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Progression() As Execution.Progression
        Get
            Return mProgression
        End Get
        Set(ByVal value As Execution.Progression)
            mProgression = value
            If value IsNot Nothing Then value.Bind(lbText, ProgressBar1, bBreak)
        End Set
    End Property

    Private mProgression2 As Execution.Progression
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Progression2() As Execution.Progression
        Get
            Return mProgression2
        End Get
        Set(ByVal value As Execution.Progression)
            mProgression2 = value
            ProgressBar2.Visible = value IsNot Nothing
            If value IsNot Nothing Then value.Bind(ProgressBar2)
            LayoutBars()
        End Set
    End Property

    Private mProgression2Relative As Decimal = 4
    <Browsable(True), Category("Advanced")> _
    Public Property Progression2Relative() As Decimal
        Get
            Return mProgression2Relative
        End Get
        Set(ByVal value As Decimal)
            mProgression2Relative = Math.Max(value, 1)
            LayoutBars()
        End Set
    End Property

    Private mIsVertical As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsVertical() As Boolean
        Get
            Return mIsVertical
        End Get
        Set(ByVal value As Boolean)
            mIsVertical = value
            LayoutBars()
        End Set
    End Property

    Private Sub LayoutBars()
        ProgressBar2.Dock = If(mIsVertical, DockStyle.Bottom, DockStyle.Right)
        ProgressBar2.Height = CInt(BarPanel.Height / mProgression2Relative)
        ProgressBar2.Width = CInt(BarPanel.Width / mProgression2Relative)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutBars()
    End Sub

    <Browsable(True), Category("Advanced")> _
    Public Property Maximum() As Integer
        Get
            Return ProgressBar1.Maximum
        End Get
        Set(ByVal value As Integer)
            ProgressBar1.Maximum = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property Value() As Integer
        Get
            Return ProgressBar1.Value
        End Get
        Set(ByVal value As Integer)
            ProgressBar1.Value = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Overrides Property Text() As String
        Get
            Return Label.Text
        End Get
        Set(ByVal value As String)
            Label.Text = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property LabelWidth() As Integer
        Get
            Return Label.Width
        End Get
        Set(ByVal value As Integer)
            Label.Width = value
        End Set
    End Property

    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property MaxFieldWidth() As Integer
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsOptimizeSteps() As Boolean

    <Browsable(True), Category("Advanced")> _
    Public Property IsLabelVisible() As Boolean
        Get
            Return mIsLabelVisible
        End Get
        Set(ByVal value As Boolean)
            mIsLabelVisible = value
            Label.Visible = value
        End Set
    End Property
    Private mIsLabelVisible As Boolean = True

    <Browsable(True), Category("Advanced")> _
    Public Property IsTextVisible() As Boolean
        Get
            Return mIsTextVisible
        End Get
        Set(ByVal value As Boolean)
            mIsTextVisible = value
            lbText.Visible = value
        End Set
    End Property
    Private mIsTextVisible As Boolean

    <Browsable(True), Category("Advanced")> _
    Public Property IsBreakVisible() As Boolean
        Get
            Return mIsBreakVisible
        End Get
        Set(ByVal value As Boolean)
            mIsBreakVisible = value
            bBreak.Visible = value
        End Set
    End Property
    Private mIsBreakVisible As Boolean = True

    <Browsable(True), Category("Advanced")> _
    Public Property IsLabelBorder() As Boolean
        Get
            Return Label.IsLabelBorder
        End Get
        Set(ByVal value As Boolean)
            Label.IsLabelBorder = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsBold() As Boolean
        Get
            Return Label.IsBold
        End Get
        Set(ByVal value As Boolean)
            Label.IsBold = value
        End Set
    End Property

    ''' <summary>The control shows itself once its progression reports a step or a text.</summary>
    Private Sub mProgression_Progress(ByVal sender As Object, ByVal e As EventArgs) Handles mProgression.ProgressState, mProgression.ProgressText
        If Not Visible Then Visible = True
    End Sub

    Private Sub bBreak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bBreak.Click
        RaiseEvent AfterBreakClick(Me, e)
    End Sub

    Public Event AfterBreakClick(ByVal sender As Object, ByVal e As EventArgs)
End Class
End Namespace
