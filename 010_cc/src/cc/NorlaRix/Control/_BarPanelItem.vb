' Provides a DotNetBar tab item that belongs to a TabPanel and shows one hosted control docked
' inside its attached SuperTabControlPanel. It also carries event argument types and color
' wrappers for that item. The item loads its content lazily: DoExpand adds and fills the
' FillControl once, between the BeforeFillControl and AfterFillControl events. Expand-change and
' close events are raised through Do* methods that catch handler exceptions and report them
' through [Do].Msg. Color wrappers write their state tables into one SuperTabColorStates, which
' SetColorStates assigns as the item's ColorTable.Default.
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Application

Namespace cc.NorlaRix.Control

''' <summary>
''' Members that use TabPanel need the item to be built with the Friend constructor. The
''' parameterless and container constructors leave TabPanel as Nothing.
''' </summary>
Public Class TabPanelItem
    Inherits DevComponents.DotNetBar.SuperTabItem

    Private components As System.ComponentModel.IContainer

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's own parameterless constructor, so the components container
        ' exists before the item joins the designer container.
        MyClass.New()

        '
        'Required for Windows.Forms Class Composition Designer support
        '
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        '
        'Required for Windows.Forms Class Composition Designer support
        '
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components container
        ' throws.
        Try
            If disposing Then
                If (Not (components) Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
    End Sub

    Friend Sub New(ByVal TabPanel As TabPanel)
        MyBase.New()
        ' TabPanel is assigned before DisplayIndex because the DisplayIndex setter forwards to
        ' TabPanel.SetDisplayIndex only when TabPanel is set.
        Me.TabPanel = TabPanel
        ' With three entries already in TabPanelItems, the item gets display index 2, the last
        ' position.
        DisplayIndex = TabPanel.TabPanelItems.Count - 1
    End Sub

    ''' <summary>
    ''' Notes: Indices are maintained internally
    '''        so any inserts, deletions or moves will
    '''        update this property accordingly.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Index() As Integer
        Get
            ' The position is looked up on each read, so it follows later inserts and moves. It is
            ' -1 when the item is not in the collection.
            Return TabPanel.TabPanelItems.IndexOf(Me)
        End Get
    End Property

    Public ReadOnly TabPanel As TabPanel
    Private mColors As TabPanelItemColors

    Public ReadOnly Property Colors() As TabPanelItemColors
        Get
            ' Created on first access and reused after that.
            If mColors Is Nothing Then
                mColors = New TabPanelItemColors(Me)
            End If
            Return mColors
        End Get
    End Property

    Dim mColorTable As DevComponents.DotNetBar.Rendering.SuperTabItemColorTable
    Public ReadOnly Property ColorTable() As DevComponents.DotNetBar.Rendering.SuperTabItemColorTable
        Get
            ' On first access the new table is also assigned to TabColor once. Later reads return
            ' the same table, which SetColorStates writes into.
            If mColorTable Is Nothing Then
                mColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemColorTable()
                Me.TabColor = mColorTable
            End If
            Return mColorTable
        End Get
    End Property

    ''' <summary>
    ''' Compare Name of TabPanelItem without 'Tab' at begin, I assume that Tab is leaved as predefined Prefix
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsName(ByVal Name As String) As Boolean
        ' For an item named "TabOrders", both "TabOrders" and "Orders" match. An argument that
        ' already starts with "Tab" must match exactly. If neither case matches, the result keeps
        ' its default of False.
        If Me.Name = Name OrElse (Not Name.StartsWith("Tab") AndAlso Me.Name = "Tab" & Name) Then
            IsName = True
        Else
        End If
    End Function

    Private mIsExpanded As Boolean
    Public ReadOnly Property IsExpanded() As Boolean
        Get
            ' True when the last AfterExpandChange reported expanded, or whenever this item is the
            ' panel's selected tab.
            Return mIsExpanded OrElse Me.TabPanel.SelectedTab Is Me
        End Get
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Enabled = MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' The flag is raised only for the duration of the base change, so TabPanel can tell
            ' the change comes from this item.
            TabPanel.OnEnableChange = True
            MyBase.Enabled = Value
            TabPanel.OnEnableChange = False
        End Set
    End Property

    Public Shadows Property Visible() As Boolean
        Get
            Visible = MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Same bracketing as Enabled, using the visible-change flag.
            TabPanel.OnVisibleChange = True
            MyBase.Visible = Value
            TabPanel.OnVisibleChange = False
        End Set
    End Property

    Private mIsCloseButton As Boolean
    Public Property IsCloseButton() As Boolean
        Get
            Return mIsCloseButton
        End Get
        Set(ByVal Value As Boolean)
            mIsCloseButton = Value
            Me.CloseButtonVisible = Value
            ' Turning the button on also enables close buttons on the whole tab control. Turning
            ' it off leaves that control-wide setting unchanged.
            If Value Then Me.TabPanel.TabControl.CloseButtonOnTabsVisible = True
        End Set
    End Property

    ''' <summary>
    ''' Returns TabPanel Control 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TabControlPanel() As DevComponents.DotNetBar.SuperTabControlPanel
        Get
            ' Returns Nothing when the attached control is not a SuperTabControlPanel.
            Return TryCast(Me.AttachedControl, DevComponents.DotNetBar.SuperTabControlPanel)
        End Get
    End Property

    ''' <summary>
    ''' Hosted is control with logic of the panel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasHostedControl() As Boolean
        Get
            Return HostedControl IsNot Nothing
        End Get
    End Property

    Friend OnHostedControl As Boolean
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property HostedControl() As Windows.Forms.Control
        Get
            If (TypeOf Me.AttachedControl Is DevComponents.DotNetBar.SuperTabControlPanel) Then
                Dim Panel As DevComponents.DotNetBar.SuperTabControlPanel = Me.AttachedControl
                ' The hosted control is the panel's first child.
                If Panel.Controls.Count <> 0 Then
                    Return Panel.Controls(0)
                ElseIf TabPanel.IsHideFirstTab AndAlso TabPanel.TabControl.Tabs.Count = 1 AndAlso TabPanel.Controls.Count > 0 AndAlso TabPanel.Controls(TabPanel.Controls.Count - 1) IsNot TabPanel.TabControl Then
                    Return TabPanel.Controls(TabPanel.Controls.Count - 1)
                End If
            End If
            Return Nothing
        End Get
        Set(ByVal Value As Windows.Forms.Control)
            ' Does nothing unless the attached control is a panel. A non-null value replaces the
            ' current content, with OnHostedControl True during the swap. Nothing just clears the
            ' panel.
            If (TypeOf Me.AttachedControl Is DevComponents.DotNetBar.SuperTabControlPanel) Then
                If Value IsNot Nothing Then
                    OnHostedControl = True
                    RemoveControls()
                    Add(Value)
                    OnHostedControl = False
                Else
                    RemoveControls()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Controls already in the panel are ignored. A new control is docked to fill, registered with
    ''' TabPanel for change tracking, and then TabPanel rechecks its tabs. Add does not remove
    ''' earlier children, while HostedControl reports only the first one.
    ''' </summary>
    Public Sub Add(ByVal Control As Windows.Forms.Control)
        If TypeOf Me.AttachedControl Is DevComponents.DotNetBar.SuperTabControlPanel Then
            Dim Panel As DevComponents.DotNetBar.SuperTabControlPanel = Me.AttachedControl
            If Not Panel.Controls.Contains(Control) Then
                Control.Dock = Windows.Forms.DockStyle.Fill
                Panel.Controls.Add(Control)
                TabPanel.AddChangeControl(Control)
                TabPanel.CheckTabs()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The attached control is converted to a panel without a check, so callers test its type
    ''' first. Only the first child is unregistered from TabPanel, but all children are cleared.
    ''' </summary>
    Private Sub RemoveControls()
        Dim panel As DevComponents.DotNetBar.SuperTabControlPanel = Me.AttachedControl
        If panel.Controls.Count <> 0 Then
            TabPanel.RemoveChangeControl(panel.Controls(0))
            panel.Controls.Clear()
        End If
    End Sub

    Friend mDisplayIndex As Integer
    Public Property DisplayIndex() As Integer
        Get
            Return mDisplayIndex
        End Get
        Set(ByVal Value As Integer)
            mDisplayIndex = Value
            ' Assigning mDisplayIndex directly, which Friend code can do, skips this forwarding to
            ' TabPanel.
            If Not TabPanel Is Nothing Then TabPanel.SetDisplayIndex(Me, Value)
        End Set
    End Property

    Friend mControlName As String
    Public ReadOnly Property ControlName() As String
        Get
            ' Any non-empty stored name wins, and VB string comparison treats Nothing as empty
            ' here. Otherwise the hosted control's name is used, or String.Empty when nothing is
            ' hosted.
            If mControlName > String.Empty Then
                Return mControlName
            ElseIf Not HostedControl Is Nothing Then
                Return HostedControl.Name
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public FillControl As IControl

    Private IsControlFilled As Boolean
    Friend Sub DoExpand()
        ' The flag is set before the event, so the fill runs at most once per item, even when a
        ' handler cancels it or no FillControl is set.
        If Not IsControlFilled Then
            IsControlFilled = True
            Dim e As New TabPanelItemBeforeEventArgs(Me, IsExpanded)
            RaiseEvent BeforeFillControl(Me, e)
            If Not e.Cancel AndAlso Not FillControl Is Nothing Then
                [Do].CursorWait()
                Try
                    Me.Add(FillControl.Control)
                    ' FillControl must also implement IFillControl, or this cast throws after the
                    ' control has already been added.
                    CType(FillControl, IFillControl).Fill()
                Finally
                    ' The wait cursor is reset even if adding or filling throws. In that case
                    ' AfterFillControl is not raised.
                    [Do].CursorReset()
                End Try
                RaiseEvent AfterFillControl(Me, e)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Set layout for children controls
    ''' </summary>
    ''' <param name="Bag"></param>
    ''' <remarks></remarks>
    Public Sub SetLayout(ByVal Bag As Bag)
        ' An empty bag returns early and leaves Expanded and the children's layout unchanged. The
        ' two SpeedMeasurement calls mark the start and end of the layout step.
        If Bag.IsEmpty Then Return
        SpeedMeasurement.Add("Panel." & Name, "Layout", False)
        Expanded = Bag.BooleanValue("Expanded")
        My.ControlMaster.SetLayoutToChildren(Bag, HostedControl)
        SpeedMeasurement.Add("Panel." & Name, "Layout", True)
    End Sub

    ''' <summary>
    ''' Get layout for children controls
    ''' </summary>
    ''' <param name="Bag"></param>
    ''' <remarks></remarks>
    Public Sub GetLayout(ByVal Bag As Bag)
        ' Writes the same "Expanded" key that SetLayout reads, then collects the children's layout
        ' from the hosted control.
        Bag.BooleanValue("Expanded") = Expanded
        My.ControlMaster.GetLayoutFromChildren(Bag, HostedControl)
    End Sub

    ''' <summary>
    ''' The public overloads build event arguments from the current IsExpanded value and pass them
    ''' to the Friend versions.
    ''' </summary>
    Public Sub DoBeforeExpandChange()
        Dim e As New TabPanelItemBeforeEventArgs(Me, IsExpanded)
        DoBeforeExpandChange(e)
    End Sub

    Public Sub DoAfterExpandChange()
        Dim e As New TabPanelItemEventArgs(Me, IsExpanded)
        DoAfterExpandChange(e)
    End Sub

    ''' <summary>
    ''' occurs before panel will be expanded 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event BeforeExpandChange(ByVal sender As Object, ByVal e As TabPanelItemBeforeEventArgs)
    Friend Sub DoBeforeExpandChange(ByVal e As TabPanelItemBeforeEventArgs)
        Try
            ' Handler exceptions are caught and reported through [Do].Msg rather than propagated
            ' to the caller.
            RaiseEvent BeforeExpandChange(Me, e)
        Catch ex As Exception
            [Do].Msg("TabPanelItem.DoBeforeExpandChange", ex)
        End Try
    End Sub


    ''' <summary>
    ''' occurs after panel was expanded
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event AfterExpandChange(ByVal sender As Object, ByVal e As TabPanelItemEventArgs)
    Friend Sub DoAfterExpandChange(ByVal e As TabPanelItemEventArgs)
        Try
            ' The stored state is updated before the event is raised, so handlers that read
            ' IsExpanded already see the new value.
            mIsExpanded = e.IsExpanded
            RaiseEvent AfterExpandChange(Me, e)
        Catch ex As Exception
            [Do].Msg("TabPanelItem.DoAfterExpandChange", ex)
        End Try
    End Sub

    Public Sub Quit()
        ' The hosted control is detached through the setter, which unregisters it from TabPanel,
        ' before it is disposed. The item is disposed afterwards.
        If Not HostedControl Is Nothing Then
            Dim Hosted As Windows.Forms.Control = HostedControl
            HostedControl = Nothing
            Hosted.Dispose()
        End If
        MyBase.Dispose()
    End Sub

    Public Event BeforeFillControl(ByVal sender As Object, ByVal e As TabPanelItemBeforeEventArgs)
    Public Event AfterFillControl(ByVal sender As Object, ByVal e As TabPanelItemEventArgs)

    ''' <summary>
    ''' occurs after panel was closed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event AfterClose(ByVal sender As Object, ByVal e As TabPanelItemEventArgs)
    Public Sub DoAfterClose(ByVal e As TabPanelItemEventArgs)
        Try
            ' As with the expand events, handler exceptions are reported through [Do].Msg and not
            ' rethrown.
            RaiseEvent AfterClose(Me, e)
        Catch ex As Exception
            [Do].Msg("TabPanelItem.DoAfterClose", ex)
        End Try
    End Sub

    Private Sub TabPanelItem_TabColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TabColorChanged

    End Sub
End Class

Public Class TabPanelItemEventArgs
    Inherits EventArgs

    Public ReadOnly PanelItem As TabPanelItem
    Public ReadOnly IsExpanded As Boolean
    Public ReadOnly Index As Integer

    Public Sub New(ByVal PanelItem As TabPanelItem, ByVal IsExpanded As Boolean)
        Me.PanelItem = PanelItem
        Me.IsExpanded = IsExpanded
        ' Index is taken once, at construction, from the parent's SubItems and is -1 when the item
        ' has no parent. It can differ from TabPanelItem.Index, which uses TabPanelItems.
        If PanelItem.Parent Is Nothing Then
            Index = -1
        Else
            Index = PanelItem.Parent.SubItems.IndexOf(PanelItem)
        End If
    End Sub

End Class

Public Class TabPanelItemBeforeEventArgs
    Inherits TabPanelItemEventArgs

    ''' <summary>
    ''' Handlers set Cancel to stop the action. In this file only DoExpand reads it.
    ''' </summary>
    Public Cancel As Boolean

    Public Sub New(ByVal PanelItem As TabPanelItem, ByVal IsExpanded As Boolean)
        MyBase.New(PanelItem, IsExpanded)
    End Sub

End Class

Public Class TabPanelItemColors
    Friend ReadOnly TabPanelItem As TabPanelItem
    Public Sub New(ByVal TabPanelItem As TabPanelItem)
        Me.TabPanelItem = TabPanelItem
    End Sub

    ''' <summary>
    ''' One SuperTabColorStates instance is shared by the Normal, Selected and Default wrappers.
    ''' </summary>
    Private mColorStates As DevComponents.DotNetBar.Rendering.SuperTabColorStates

    Public ReadOnly Property ColorStates() As DevComponents.DotNetBar.Rendering.SuperTabColorStates
        Get
            If mColorStates Is Nothing Then
                mColorStates = New DevComponents.DotNetBar.Rendering.SuperTabColorStates()
            End If
            Return mColorStates
        End Get
    End Property

    Private mNormal As TabPanelItemColor
    Public ReadOnly Property Normal() As TabPanelItemColor
        Get
            If mNormal Is Nothing Then
                ' Each wrapper is created on first access, and its constructor registers its own
                ' table into ColorStates.
                mNormal = New TabPanelItemColor(Me, ColorStates, TabPanelItemColorStates.Normal)
            End If
            Return mNormal
        End Get
    End Property

    Private mSelected As TabPanelItemColor
    Public ReadOnly Property Selected() As TabPanelItemColor
        Get
            If mSelected Is Nothing Then
                mSelected = New TabPanelItemColor(Me, ColorStates, TabPanelItemColorStates.Selected)
            End If
            Return mSelected
        End Get
    End Property

    Private mDefault As TabPanelItemColor
    Public ReadOnly Property [Default]() As TabPanelItemColor
        Get
            If mDefault Is Nothing Then
                mDefault = New TabPanelItemColor(Me, ColorStates, TabPanelItemColorStates.Default)
            End If
            Return mDefault
        End Get
    End Property
End Class

Public Class TabPanelItemColor

#Region "Parent Definitions"
    Private ReadOnly Parent As TabPanelItemColors
    Private ReadOnly ColorState As TabPanelItemColorStates
    Private ReadOnly ColorStates As DevComponents.DotNetBar.Rendering.SuperTabColorStates

    Public Sub New(ByVal Parent As TabPanelItemColors, ByVal ColorStates As DevComponents.DotNetBar.Rendering.SuperTabColorStates, ByVal ColorState As TabPanelItemColorStates)
        Me.Parent = Parent
        Me.ColorStates = ColorStates
        Me.ColorState = ColorState
        Select Case Me.ColorState
            Case TabPanelItemColorStates.Normal
                ColorStates.Normal = StateColorTable
            Case TabPanelItemColorStates.Selected
                ColorStates.Selected = StateColorTable
            ' Default writes the same table into both the Normal and the Selected slot. So
            ' whichever wrapper is created last owns a slot: reading Selected and then Default
            ' leaves Default's table in both slots.
            Case Else
                ColorStates.Normal = StateColorTable
                ColorStates.Selected = StateColorTable
        End Select
    End Sub
#End Region

    Private mStateColorTable As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable
    Public ReadOnly Property StateColorTable() As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable
        Get
            If mStateColorTable Is Nothing Then
                mStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
            End If
            Return mStateColorTable
        End Get
    End Property

    Private mTextColor As Color
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property TextColor() As Color
        Get
            Return mTextColor
        End Get
        Set(ByVal Value As Color)
            ' Each setter does nothing when the value is unchanged. Otherwise it updates the state
            ' table and reassigns the color states to the item.
            If Not mTextColor = Value Then
                mTextColor = Value
                StateColorTable.Text = Value
                SetColorStates()
            End If
        End Set
    End Property

    Private mBorderColor As Color
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal Value As Color)
            If Not mBorderColor = Value Then
                mBorderColor = Value
                StateColorTable.InnerBorder = Value
                SetColorStates()
            End If
        End Set
    End Property

    Private mBackColor As Color
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property BackColor() As Color
        Get
            Return mBackColor
        End Get
        Set(ByVal Value As Color)
            If Not mBackColor = Value Then
                mBackColor = Value

                ' An empty color clears the background colors; any other color sets a single-color
                ' background.
                If Value.IsEmpty Then
                    StateColorTable.Background.Colors = Nothing
                Else
                    StateColorTable.Background.Colors = New Color() {Value}
                End If
                SetColorStates()
            End If
        End Set
    End Property

    Public Sub SetColorStates()
        ' Reading ColorTable on the first call also assigns that table to the item's TabColor, so
        ' the shared states become the item's default colors.
        Parent.TabPanelItem.ColorTable.Default = ColorStates
    End Sub
End Class

End Namespace
