Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' Tabs with panels (a SuperTabControl) whose tabs are TabPanelItems, each hosting one control. A
''' tab is filled and expanded when it is selected. With IsHideFirstTab a single tab shows no tab
''' strip.
''' </summary>
Public Class TabPanel
    Inherits UserControl

    Public WithEvents TabControl As New DevComponents.DotNetBar.SuperTabControl
    Public ReadOnly TabPanelItems As New List(Of TabPanelItem)
    Friend OnEnableChange As Boolean
    Friend OnVisibleChange As Boolean

    Public Sub New()
        TabControl.Dock = DockStyle.Fill
        Controls.Add(TabControl)
    End Sub

    <Browsable(True), Category("Advanced")> Public Property IsHideFirstTab() As Boolean

    ''' <summary>Adds a tab named Name that shows Control.</summary>
    Public Function Add(ByVal Name As String, ByVal Text As String, ByVal Control As System.Windows.Forms.Control) As TabPanelItem
        Dim Item As New TabPanelItem(Me)
        Item.Name = Name
        Item.Text = Text
        Dim Panel As New DevComponents.DotNetBar.SuperTabControlPanel
        Panel.Dock = DockStyle.Fill
        Item.AttachedControl = Panel
        TabControl.Controls.Add(Panel)
        TabControl.Tabs.Add(Item)
        If Control IsNot Nothing Then Item.HostedControl = Control
        If TabControl.SelectedTab Is Nothing Then TabControl.SelectedTab = Item
        CheckTabs()
        Return Item
    End Function

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedTab() As TabPanelItem
        Get
            Return TryCast(TabControl.SelectedTab, TabPanelItem)
        End Get
        Set(ByVal value As TabPanelItem)
            TabControl.SelectedTab = value
        End Set
    End Property

    ''' <summary>Moves Item to Index; an item not yet listed is appended.</summary>
    Friend Sub SetDisplayIndex(ByVal Item As TabPanelItem, ByVal Index As Integer)
        If Not TabPanelItems.Contains(Item) Then
            TabPanelItems.Add(Item)
            Item.mDisplayIndex = TabPanelItems.Count - 1
            Exit Sub
        End If
        TabPanelItems.Remove(Item)
        Index = Math.Min(Math.Max(Index, 0), TabPanelItems.Count)
        TabPanelItems.Insert(Index, Item)
        Item.mDisplayIndex = Index
        If TabControl.Tabs.Contains(Item) Then
            TabControl.Tabs.Remove(Item)
            TabControl.Tabs.Insert(Math.Min(Index, TabControl.Tabs.Count), Item)
        End If
    End Sub

    Friend Sub CheckTabs()
        TabControl.TabStrip.Visible = Not (IsHideFirstTab AndAlso TabControl.Tabs.Count = 1)
    End Sub

    Public Sub AddChangeControl(ByVal Control As System.Windows.Forms.Control)
        Dim C As IChangeableControl = TryCast(Control, IChangeableControl)
        If C IsNot Nothing Then AddHandler C.AfterChange, AddressOf ChangeControl_AfterChange
    End Sub

    Public Sub RemoveChangeControl(ByVal Control As System.Windows.Forms.Control)
        Dim C As IChangeableControl = TryCast(Control, IChangeableControl)
        If C IsNot Nothing Then RemoveHandler C.AfterChange, AddressOf ChangeControl_AfterChange
    End Sub

    Private Sub ChangeControl_AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs)
        RaiseEvent AfterChange(sender, e)
    End Sub

    Public Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs)

    Private Sub TabControl_SelectedTabChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangingEventArgs) Handles TabControl.SelectedTabChanging
        Dim Item As TabPanelItem = TryCast(e.NewValue, TabPanelItem)
        If Item Is Nothing Then Exit Sub
        Dim Args As New TabPanelItemBeforeEventArgs(Item, Item.IsExpanded)
        Item.DoBeforeExpandChange(Args)
        e.Cancel = Args.Cancel
    End Sub

    Private Sub TabControl_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs) Handles TabControl.SelectedTabChanged
        Dim Item As TabPanelItem = TryCast(e.NewValue, TabPanelItem)
        If Item Is Nothing Then Exit Sub
        Item.DoExpand()
        Item.DoAfterExpandChange()
    End Sub
End Class
End Namespace
