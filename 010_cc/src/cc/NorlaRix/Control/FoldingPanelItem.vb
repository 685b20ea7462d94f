' A collapsible header row for a folding panel: a title label with an expand toggle and an
' optional close button, plus an optional managed control placed below it in the same parent. Fill
' binds the item to a FoldingPanelControlContext, and toggle changes are ignored until it has run.
' A label click or toggle change flows through IsExpanded into SetExpanded, which raises a
' cancellable BeforeExpandChange, swaps the arrow image, shows or hides the managed control and
' then raises AfterExpandChange. Several getters fall back to colors on Context.FoldingPanel, so
' Context must be set before they are read. Quit releases the managed control and disposes the
' item.
Imports DevComponents.DotNetBar
Namespace cc.NorlaRix.Control
Public Class FoldingPanelItem
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Set by either Fill overload; until then bExpand_CheckedChanged returns without changing
    ''' state.
    ''' </summary>
    Private IsFilled As Boolean

    'Имя контрола
    Public ControlName As String

    'Ссылка на холдер
    Private WithEvents Context As FoldingPanelControlContext

    'Якорь ширина
    Friend IsAnchored As Boolean

    ''' <summary>
    ''' The Visible getter returns this field rather than the base value, so it reports the last
    ''' requested visibility even while a parent is hidden.
    ''' </summary>
    Private mVisible As Boolean = True
    Private mLabelText As String = "Title"
    Private mIsCloseButton As Boolean = False
    Private mCloseButtonImage As Image = Global.My.Resources.close24i
    ''' <summary>
    ''' The requested state; mShownExpanded holds the state last applied to the UI, and SetExpanded
    ''' acts only when the two differ.
    ''' </summary>
    Private mIsExpanded As Boolean = False
    Private mIsHasEditorData As Boolean
    ''' <summary>
    ''' New Color() is Color.Empty, so HasEditorDataColor falls back to the panel's color until a
    ''' value is set.
    ''' </summary>
    Private mHasEditorDataColor As Color = New Color()

    Public Sub Fill(ByVal Context As FoldingPanelControlContext, ByVal LabelText As String)
        Me.Context = Context
        Me.LabelText = LabelText
        ' PanelBackColor falls back to Context.FoldingPanel, so Context has to be assigned first,
        ' as the line above does.
        If Not PanelBackColor.IsEmpty Then lbText.BackColor = PanelBackColor
        IsFilled = True
    End Sub
    Public Sub Fill(ByVal Context As FoldingPanelControlContext, ByVal LabelText As String, ByVal ManagedControl As System.Windows.Forms.Control)
        Me.Context = Context
        Me.LabelText = LabelText
        ' Assigning ManagedControl calls SetParent, which reads Context, so this must come after
        ' Context is set.
        Me.ManagedControl = ManagedControl
        If Not PanelBackColor.IsEmpty Then lbText.BackColor = PanelBackColor
        IsFilled = True
    End Sub
    ''' <summary>
    ''' Unless the context asks to keep the editor, a late-bound Quit is called on it; if that call
    ''' throws, including when the control has no Quit member, the control is disposed instead.
    ''' </summary>
    Public Sub Quit()
        If ManagedControl IsNot Nothing Then
            If Not Context.IsDoNotDisposeManageEditor Then
                Try
                    CObj(ManagedControl).Quit()
                Catch ex As Exception
                    ManagedControl.Dispose()
                End Try
            End If


            ' The field is cleared directly rather than through the property, so the toggle and
            ' SetExpanded are not touched during teardown.
            ManagedControl.Parent = Nothing
            mManagedControl = Nothing
        End If
        ' After this, getters that fall back to Context (colors, Me_Resize, location handling) can
        ' no longer be used.
        Context = Nothing
        MyBase.Dispose()
    End Sub

    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Shadows Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            mVisible = value
            MyBase.Visible = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property LabelText() As String
        Get
            Return mLabelText
        End Get
        Set(ByVal value As String)
            mLabelText = value
            lbText.Text = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property IsCloseButton() As Boolean
        Get
            Return mIsCloseButton
        End Get
        Set(ByVal value As Boolean)
            mIsCloseButton = value
            bClose.Visible = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property CloseButtonImage() As Image
        Get
            Return mCloseButtonImage
        End Get
        Set(ByVal value As Image)
            mCloseButtonImage = value
            bClose.Image = value
        End Set
    End Property
    ''' <summary>
    ''' Shares the label's image, which SetExpanded overwrites with an up or down arrow on every
    ''' applied change.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Image() As Image
        Get
            Return lbText.Image
        End Get
        Set(ByVal value As Image)
            lbText.Image = value
        End Set
    End Property
    Public ReadOnly Property Style() As ElementStyle
        Get
            Return lbText.BackgroundStyle
        End Get
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property IsExpanded() As Boolean
        Get
            Return mIsExpanded
        End Get
        Set(ByVal value As Boolean)
            ' Equal values return early, so SetExpanded runs only on a real change.
            If mIsExpanded = value Then Return
            mIsExpanded = value
            SetExpanded()
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property IsHasEditorData() As Boolean
        Get
            Return mIsHasEditorData
        End Get
        Set(ByVal value As Boolean)
            If mIsHasEditorData = value Then Return
            mIsHasEditorData = value
            ' Repaints the label so lbText_Paint adds or removes the marker dot.
            lbText.Invalidate()
        End Set
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property HasEditorDataColor() As Color
        Get
            ' An empty color means unset; the panel-wide color is used, which requires Context.
            If mHasEditorDataColor.IsEmpty Then
                Return Context.FoldingPanel.HasEditorDataColor
            Else
                Return mHasEditorDataColor
            End If
        End Get
        Set(ByVal value As Color)
            If mHasEditorDataColor = value Then Return
            mHasEditorDataColor = value
        End Set
    End Property
    ''' <summary>
    ''' When IsHasEditorData is set, a filled 4x4 dot is drawn at (20,2) in label coordinates in
    ''' HasEditorDataColor.
    ''' </summary>
    Private Sub lbText_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lbText.Paint
        If IsHasEditorData Then
            Dim p As New Pen(HasEditorDataColor, 1)
            Dim r As New Rectangle(20, 2, 4, 4)
            Dim b As New SolidBrush(HasEditorDataColor)
            e.Graphics.FillEllipse(b, r)
            p.Dispose()
            b.Dispose()
        End If
    End Sub

    Public Sub PerformClick()
        bExpand.PerformClick()
    End Sub

    Public Sub Expand()
        IsExpanded = True
    End Sub
    Public Sub Collapse()
        IsExpanded = False
    End Sub

    Private mShownExpanded As Boolean
    Private onExpand As Boolean
    Private Sub SetExpanded()
        If mShownExpanded = IsExpanded Then Return
        If onExpand Then Return
        ' Saved so a cancelled change can restore the shown, requested and toggle states together.
        ' Example: shown False, IsExpanded set True, a handler cancels, and all three go back to
        ' False.
        Dim CurrentValue As Boolean = mShownExpanded
        mShownExpanded = IsExpanded
        Dim E As New FoldingPanelItemBeforeEventArgs(Me)
        ' Raised before any visual change, so a handler setting Cancel leaves the image and editor
        ' untouched, and IsExpanded and the toggle go back to the shown state. A handler that
        ' throws is only reported and does not cancel.
        DoBeforeExpandChange(E)
        If E.Cancel Then Me.mShownExpanded = CurrentValue : mIsExpanded = CurrentValue : bExpand.Checked = CurrentValue : Return
        ' While set, the bExpand.Checked change below re-enters bExpand_CheckedChanged, and that
        ' call returns here at once.
        onExpand = True
        ' The arrow points up while expanded and down while collapsed.
        If IsExpanded Then
            lbText.Image = Global.My.Resources.navigate_up16i
        Else
            lbText.Image = Global.My.Resources.navigate_down16i
        End If
        bExpand.Checked = IsExpanded
        If HasManagedControl Then
            ' When expanding, an editor whose bottom lies below the panel's bottom is scrolled
            ' into view.
            ManagedControl.Visible = Me.IsExpanded
            If IsExpanded AndAlso ManagedControl.Bottom > Context.FoldingPanel.Bottom Then
                Context.FoldingPanel.ScrollControlIntoView(ManagedControl)
            End If
        End If
        ' The same args object the before-handlers saw is passed on.
        DoAfterExpandChange(E)
        onExpand = False
    End Sub

    Private Sub bExpand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bExpand.CheckedChanged
        If Not IsFilled Then Return
        ' Unchecking is ignored when this is the only item and it has an editor, so a lone editor
        ' cannot be collapsed from the toggle.
        If Not bExpand.Checked AndAlso Context.FoldingPanelItems.Count = 1 AndAlso HasManagedControl Then Return
        IsExpanded = bExpand.Checked
        ' If the setter already applied the change, shown and requested states match and this call
        ' returns at once.
        SetExpanded()
    End Sub
    Private Sub lbText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbText.Click
        ' Clicking the title flips the toggle, so both routes converge on bExpand_CheckedChanged.
        bExpand.Checked = Not bExpand.Checked
    End Sub

    ''' <summary>
    ''' Public so hosts can raise the event themselves; handler exceptions go to [Do].Msg instead of
    ''' propagating.
    ''' </summary>
    Public Sub DoBeforeExpandChange(ByVal Args As FoldingPanelItemBeforeEventArgs)
        Try
            RaiseEvent BeforeExpandChange(Me, Args)
        Catch ex As Exception
            [Do].Msg("FoldingPanelItem.BeforeExpandChange", ex)
        End Try
    End Sub
    Public Sub DoAfterExpandChange(ByVal Args As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterExpandChange(Me, Args)
        Catch ex As Exception
            [Do].Msg("FoldingPanelItem.AfterExpandChange", ex)
        End Try
    End Sub

    Public Event BeforeExpandChange(ByVal sender As Object, ByVal e As FoldingPanelItemBeforeEventArgs)
    Public Event AfterExpandChange(ByVal sender As Object, ByVal e As FoldingPanelItemEventArgs)

    ''' <summary>
    ''' Focus changes of the managed control are re-raised as item events through the wrappers
    ''' below, which report handler exceptions the same way.
    ''' </summary>
    Private Sub mManagedControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mManagedControl.GotFocus
        Dim args As New FoldingPanelItemEventArgs(Me)
        DoAfterGotFocus(args)
    End Sub


    Private Sub mManagedControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mManagedControl.LostFocus
        Dim args As New FoldingPanelItemEventArgs(Me)
        DoAfterLostFocus(args)
    End Sub

    Public Sub DoAfterGotFocus(ByVal Args As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterGotFocus(Me, Args)
        Catch ex As Exception
            [Do].Msg("FoldingPanelItem.AfterGotFocus", ex)
        End Try
    End Sub
    Public Sub DoAfterLostFocus(ByVal Args As FoldingPanelItemEventArgs)
        Try
            RaiseEvent AfterLostFocus(Me, Args)
        Catch ex As Exception
            [Do].Msg("FoldingPanelItem.AfterLostFocus", ex)
        End Try
    End Sub

    Public Event AfterGotFocus(ByVal sender As Object, ByVal e As FoldingPanelItemEventArgs)
    Public Event AfterLostFocus(ByVal sender As Object, ByVal e As FoldingPanelItemEventArgs)


    ''' <summary>
    ''' The item's own BeforeCloseClick handlers run first, then the panel's; either can set Cancel,
    ''' which suppresses both after-notifications. The item does not remove itself here.
    ''' </summary>
    Private Sub bClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bClose.Click
        Dim args As New FoldingPanelItemBeforeEventArgs(Me)
        RaiseEvent BeforeCloseClick(Me, args)
        Context.FoldingPanel.DoPanelBeforeCloseClick(args)
        If args.Cancel Then Return
        Context.FoldingPanel.DoPanelAfterCloseClick(args)
        RaiseEvent AfterCloseClick(Me, args)
    End Sub

    Public Event BeforeCloseClick(ByVal sender As Object, ByVal e As FoldingPanelItemBeforeEventArgs)
    Public Event AfterCloseClick(ByVal sender As Object, ByVal e As FoldingPanelItemEventArgs)

    Public ReadOnly Property HasManagedControl() As Boolean
        Get
            Return mManagedControl IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' WithEvents binds the focus and location handlers to whichever control is currently assigned.
    ''' </summary>
    Private WithEvents mManagedControl As System.Windows.Forms.Control

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ManagedControl() As System.Windows.Forms.Control
        Get
            Return mManagedControl
        End Get
        Set(ByVal value As System.Windows.Forms.Control)
            ' A non-null control is moved into this item's parent, shown only when expanded and
            ' undocked so it can be positioned manually; Nothing disables the toggle.
            mManagedControl = value
            If value IsNot Nothing Then
                SetParent()
                value.Visible = Me.IsExpanded
                value.Dock = DockStyle.None
            End If
            bExpand.Enabled = value IsNot Nothing
            SetExpanded()
        End Set
    End Property

    ''' <summary>
    ''' Places the editor as a sibling directly below the header. Example: item Top 40, Height 24,
    ''' HostedControlDistance 2 gives an editor Top of 66. The panel is then told about the control
    ''' through AddChangeControl.
    ''' </summary>
    Private Sub SetParent()
        If Me.mManagedControl Is Nothing Then Return
        mManagedControl.Parent = Me.Parent
        mManagedControl.Location = Me.Location
        mManagedControl.Top += Me.Height + Context.FoldingPanelItems.HostedControlDistance

        Context.FoldingPanel.AddChangeControl(Me.mManagedControl)
    End Sub

    Private Sub FoldingPanelItem_ParentChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.ParentChanged
        ' If the editor was assigned before the item had a parent, SetParent left it unparented;
        ' it is attached here once the item is placed.
        If Me.Parent IsNot Nothing AndAlso Me.mManagedControl IsNot Nothing AndAlso Me.mManagedControl.Parent Is Nothing Then SetParent()
    End Sub


    ''' <summary>
    ''' Empty means inherit Context.FoldingPanel.PanelBackColor.
    ''' </summary>
    Private mPanelBackColor As Color
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Overloads Property PanelBackColor() As Color
        Get
            If mPanelBackColor.IsEmpty Then
                Return Context.FoldingPanel.PanelBackColor
            Else
                Return mPanelBackColor
            End If
        End Get
        Set(ByVal value As Color)
            mPanelBackColor = value
            lbText.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' The lowest edge the item occupies: the editor's bottom when expanded with an editor,
    ''' otherwise the item's own bottom.
    ''' </summary>
    Public Function GetBottom() As Integer
        If Not IsExpanded OrElse Not HasManagedControl Then Return Bottom
        Return ManagedControl.Bottom
    End Function

    Private Sub lbText_BackColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbText.BackColorChanged
        bClose.BackColor = lbText.BackColor
    End Sub
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' An anchored item that shrinks below 20 px is restored to the panel width, provided the
        ' panel is at least 20 px wide.
        If Me.Width < 20 AndAlso IsAnchored AndAlso Context.FoldingPanel.Width >= 20 Then Me.Width = Context.FoldingPanel.Width
    End Sub

    ''' <summary>
    ''' Guards against re-entry, since setting Top below raises LocationChanged again; handling is
    ''' also skipped while the item collection is moving controls itself.
    ''' </summary>
    Private OnLocation As Boolean
    Private Sub mManagedControl_LocationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mManagedControl.LocationChanged, Me.LocationChanged
        If OnLocation OrElse Context.FoldingPanelItems.OnLocation Then Return
        OnLocation = True
        ' Handles moves of both the item and the editor. When expanded, GetBottom is the editor's
        ' own bottom, so with non-negative height and PanelDistance the test holds and the editor
        ' snaps to item Bottom plus PanelDistance. Example: item Bottom 64, PanelDistance 4 gives
        ' editor Top 68.
        If IsExpanded AndAlso HasManagedControl AndAlso mManagedControl.Top < GetBottom() + Context.FoldingPanelItems.PanelDistance Then
            mManagedControl.Top = Me.Bottom + Context.FoldingPanelItems.PanelDistance
        End If
        OnLocation = False
    End Sub

End Class
End Namespace
