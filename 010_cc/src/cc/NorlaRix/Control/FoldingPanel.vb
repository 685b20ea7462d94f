Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' Scrolling host of FoldingPanelItems (accordion). While its layout is suspended the items are not
''' re-stacked; ResumeLayout re-stacks them. A header's close button removes its panel unless a
''' BeforePanelCloseClick handler cancels.
''' </summary>
Public Class FoldingPanel
    Inherits Panel
    Implements ISuspendLayoutControl

    Public ReadOnly Context As FoldingPanelControlContext
    Public ReadOnly FoldingPanelItems As FoldingPanelItems

    Public Sub New()
        Context = New FoldingPanelControlContext(Me)
        FoldingPanelItems = New FoldingPanelItems(Me)
        AutoScroll = True
    End Sub

    <Browsable(True), Category("Advanced")> Public Property IsOnlyOneExpanded() As Boolean
    <Browsable(True), Category("Advanced")> Public Property IsAutoExpand() As Boolean
    <Browsable(True), Category("Advanced")> Public Property IsDoNotDisposeManageEditor() As Boolean
    <Browsable(True), Category("Advanced")> Public Property IsCloseButton() As Boolean
    <Browsable(True), Category("Advanced")> Public Property CloseButtonImage() As Image = Global.My.Resources.Resources.close24i
    ''' <summary>The width of the panels; 0 or less stretches them over the host.</summary>
    <Browsable(True), Category("Advanced")> Public Property PanelWidth() As Integer
    ''' <summary>The header colour of the panels; empty keeps each header's own.</summary>
    <Browsable(True), Category("Advanced")> Public Property PanelBackColor() As Color
    <Browsable(True), Category("Advanced")> Public Property HasEditorDataColor() As Color = Color.OrangeRed

    Private mSuspendCount As Integer
    Public ReadOnly Property IsLayoutSuspended() As Boolean Implements ISuspendLayoutControl.IsLayoutSuspended
        Get
            Return mSuspendCount > 0
        End Get
    End Property

    Public Shadows Sub SuspendLayout()
        mSuspendCount += 1
        MyBase.SuspendLayout()
    End Sub

    Public Shadows Sub ResumeLayout()
        If mSuspendCount > 0 Then mSuspendCount -= 1
        MyBase.ResumeLayout()
        If mSuspendCount = 0 Then FoldingPanelItems.RecalcSizeIntern()
    End Sub

    Public Sub AdjustScrollbars()
        AdjustFormScrollbars(AutoScroll)
    End Sub

    ''' <summary>A changeable control in a panel reports its changes through AfterChange.</summary>
    Public Sub AddChangeControl(ByVal Control As System.Windows.Forms.Control)
        Dim C As IChangeableControl = TryCast(Control, IChangeableControl)
        If C IsNot Nothing Then
            RemoveHandler C.AfterChange, AddressOf ChangeControl_AfterChange
            AddHandler C.AfterChange, AddressOf ChangeControl_AfterChange
        End If
    End Sub

    Private Sub ChangeControl_AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs)
        RaiseEvent AfterChange(sender, e)
    End Sub

    Public Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs)

    Public Sub DoPanelBeforeCloseClick(ByVal Args As FoldingPanelItemBeforeEventArgs)
        Try
            RaiseEvent BeforePanelCloseClick(Me, Args)
        Catch ex As Exception
            [Do].Msg("FoldingPanel.BeforePanelCloseClick", ex)
        End Try
    End Sub

    Public Sub DoPanelAfterCloseClick(ByVal Args As FoldingPanelItemEventArgs)
        FoldingPanelItems.RemovePanel(Args.FoldingPanelItem)
        Try
            RaiseEvent AfterPanelCloseClick(Me, Args)
        Catch ex As Exception
            [Do].Msg("FoldingPanel.AfterPanelCloseClick", ex)
        End Try
    End Sub

    Public Event BeforePanelCloseClick(ByVal sender As Object, ByVal e As FoldingPanelItemBeforeEventArgs)
    Public Event AfterPanelCloseClick(ByVal sender As Object, ByVal e As FoldingPanelItemEventArgs)
End Class
End Namespace
