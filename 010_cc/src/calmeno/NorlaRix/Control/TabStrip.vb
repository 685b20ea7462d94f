' A tab strip built on DotNetBar's SuperTabStrip that keeps its selected tab in a named layout bag
' and passes tab switches to listeners that can veto them or supply a control to show.
' SetLayout(name) fetches the bag from cc.My.LayoutMaster and reselects the stored tab, while
' SaveLayout stores GetLayout's bag back under LayoutName. Both directions raise BeforeLayout,
' which may cancel, and then AfterLayout. The caller-id SuspendLayout/ResumeLayout pair lets only
' the first caller suspend and only that same caller resume. A shared flag turns layout handling
' off for every instance.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Control


    <System.ComponentModel.DefaultEvent("BeforeTabChange")> _
    Partial Public Class TabStrip
        Inherits SuperTabStrip
        Implements ILayoutControl

        Sub New()
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Id of the caller that currently owns a layout suspension; Nothing or empty means no
        ''' owner, since VB's string "=" treats Nothing as equal to "".
        ''' </summary>
        Private UpdateCallerId As String

        Overloads Sub SuspendLayout(ByVal CallerId As String)
            ' A second caller while one owns the suspension is ignored, so "Layout" followed by
            ' "Clear" suspends once, and the later ResumeLayout("Clear") does nothing because the
            ' id does not match.
            If UpdateCallerId = "" Then
                UpdateCallerId = CallerId
                Me.SuspendLayout()
            End If
        End Sub

        Overloads Sub ResumeLayout(ByVal CallerId As String)
            ' Only the owning id resumes and frees the slot, so suspend and resume must be called
            ' with the same id.
            If UpdateCallerId = CallerId Then
                Me.ResumeLayout()
                UpdateCallerId = ""
            End If
        End Sub

        Public Sub Fill()
        End Sub

        Public Sub Clear()
            SuspendLayout("Clear")

            ResumeLayout("Clear")
        End Sub

        Dim mIsTabsOnTheRight As Boolean = True
        <Browsable(True), Category("Advanced")> _
        Public Property IsTabsOnTheRight() As Boolean
            Get
                Return mIsTabsOnTheRight
            End Get
            Set(ByVal value As Boolean)
                ' SetOrient gets the inverse flag: False here means tabs go on top.
                mIsTabsOnTheRight = value
                SetOrient(Not value)
            End Set
        End Property

        ''' <summary>
        ''' Example: IsTabsOnTheRight = False calls SetOrient(True), giving Office2007 style on a
        ''' single line at the top with spacing 4; True gives VisualStudio2008Document style,
        ''' multi-line, on the right with spacing 2.
        ''' </summary>
        Private Sub SetOrient(ByVal OnTop As Boolean)
            If OnTop Then
                TabStyle = eSuperTabStyle.Office2007
                TabLayoutType = eSuperTabLayoutType.SingleLine
                TabVerticalSpacing = 4
                TabAlignment = eTabStripAlignment.Top

            Else
                TabStyle = eSuperTabStyle.VisualStudio2008Document
                TabLayoutType = eSuperTabLayoutType.MultiLine
                TabVerticalSpacing = 2
                TabAlignment = eTabStripAlignment.Right


            End If
        End Sub

        ''' <summary>
        ''' Shared by all instances; while True, GetLayout returns Nothing and both SetLayout
        ''' overloads do nothing.
        ''' </summary>
        Protected Shared IsExcludeLayout As Boolean
        Private mLayoutBag As Bag
        Private ReadOnly Property LayoutBag() As Bag
            Get
                ' Created on first use; SetLayout may later replace it with the bag it loaded.
                If mLayoutBag Is Nothing Then
                    mLayoutBag = New Bag
                End If
                Return mLayoutBag
            End Get
        End Property

        Public Sub GetLayout(ByVal LayoutName As String)
            ' The bag from GetLayout() is stored under the LayoutName property's value.
            cc.My.LayoutMaster.BagValue(Me.LayoutName) = Me.GetLayout
        End Sub

        Public Sub SaveLayout() Implements ILayoutControl.SaveLayout
            GetLayout(LayoutName)
        End Sub

        Public Function GetLayout() As Bag Implements ILayoutControl.GetLayout
            If IsExcludeLayout Then
                Return Nothing
            End If
            ' The same LayoutBag instance is filled and returned on every call; if BeforeLayout
            ' cancels, it comes back holding whatever it held before.
            With LayoutBag
                Dim Args As New LayoutBeforeEventArgs(LayoutBag, True)
                RaiseEvent BeforeLayout(Me, Args)
                If Not Args.Cancel Then
                    If SelectedTab IsNot Nothing Then
                        ' The tab is recorded by its Name, which SetLayout later looks up in Tabs.
                        .TextValue("SelectedTab") = SelectedTab.Name
                    Else
                        .TextValue("SelectedTab") = ""
                    End If
                    RaiseEvent AfterLayout(Me, Args)
                End If

                Return LayoutBag
            End With
        End Function

        Public Sub SetLayout(ByVal LayoutName As String) Implements ILayoutControl.SetLayout
            If Not IsExcludeLayout Then

                ' Enables layout and records the name before loading, so a later SaveLayout writes
                ' back under the same key.
                Me.IsEnableLayout = True
                Me.LayoutName = LayoutName
                SetLayout(cc.My.LayoutMaster.Layout(LayoutName))
            End If


        End Sub

        ''' <summary>
        ''' The start and end SpeedMeasurement entries bracket the whole restore, including both
        ''' events.
        ''' </summary>
        Private Sub SetLayout(ByVal Bag As Bag) Implements ILayoutControl.SetLayout
            If Not IsExcludeLayout Then
                cc.NorlaRix.Application.SpeedMeasurement.Add("Tabs." & Me.Name, "Layout", False)
                Dim Args As New LayoutBeforeEventArgs(Bag, False)
                RaiseEvent BeforeLayout(Me, Args)
                If Not Args.Cancel Then

                    Dim TabName As String = Bag.TextValue("SelectedTab")
                    ' An empty or Nothing name skips the restore and keeps the current bag, but
                    ' AfterLayout is still raised.
                    If TabName > "" Then
                        mLayoutBag = Bag
                        SuspendLayout("Layout")
                        ' A stored name that no longer matches a tab leaves the current selection
                        ' unchanged.
                        If Tabs.Contains(TabName) Then
                            SelectedTab = Tabs(TabName)
                        End If
                        ResumeLayout("Layout")
                    End If
                    RaiseEvent AfterLayout(Me, Args)
                End If
                cc.NorlaRix.Application.SpeedMeasurement.Add("Tabs." & Me.Name, "Layout", True)

            End If

        End Sub

        Property LayoutName() As String Implements ILayoutControl.LayoutName
            Get
                ' Falls back to the control name plus "Layout", e.g. Name "MainTabs" gives
                ' "MainTabsLayout".
                If mLayoutName = "" Then
                    Return Me.Name & "Layout"
                Else
                    Return mLayoutName
                End If
            End Get
            Set(ByVal Value As String)
                mLayoutName = Value
            End Set
        End Property
        Dim mLayoutName As String
        Dim mIsEnableLayout As Boolean


        Public Property IsEnableLayout() As Boolean Implements ILayoutControl.IsEnableLayout
            Get
                Return mIsEnableLayout
            End Get
            Set(ByVal Value As Boolean)
                mIsEnableLayout = Value
            End Set
        End Property

        Public Event AfterLayout(ByVal sender As Object, ByVal e As LayoutEventArgs) Implements ILayoutControl.AfterLayout
        Public Event BeforeLayout(ByVal sender As Object, ByVal e As LayoutBeforeEventArgs) Implements ILayoutControl.BeforeLayout


        Private mBackColor As Color
        <Browsable(True), Category("Advanced")> _
        Public Shadows Property BackColor() As Color
            Get
                Return mBackColor
            End Get
            Set(ByVal value As Color)
                mBackColor = value
                ' The tab strip background takes a colour array, so the single colour is wrapped
                ' to give a one-colour fill.
                Dim NewColor() As Color = {value}
                MyBase.BackColor = value
                MyBase.BackgroundStyle.BackColor = value
                MyBase.TabStripColor.Background.Colors = NewColor
                MyBase.BackgroundStyle.BackColor = value
            End Set
        End Property

        Dim mIsShowControlBox As Boolean
        <Browsable(True), Category("Advanced")> _
        Public Property IsShowControlBox() As Boolean
            Get
                Return mIsShowControlBox
            End Get
            Set(ByVal value As Boolean)
                mIsShowControlBox = value
                ' The stored flag and the base ControlBox visibility are kept in step here.
                MyBase.ControlBox.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Reference control whose parent, anchor, location and size a host control copies in
        ''' SetControl.
        ''' </summary>
        Dim _BaseControl As System.Windows.Forms.Control
        Property BaseControl() As System.Windows.Forms.Control
            Get
                Return _BaseControl
            End Get
            Set(ByVal Value As System.Windows.Forms.Control)
                _BaseControl = Value
            End Set
        End Property


        Private Sub Tab_SelectedTabChanging(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangingEventArgs) Handles Me.SelectedTabChanging
            ' Uses the base parameterless SuspendLayout, so it does not touch UpdateCallerId.
            SuspendLayout()
            Dim Args As New TabChangeBeforeEventArgs(e.OldValue, e.NewValue)
            DoBeforeTabChange(Args)
            ' A handler's Cancel vetoes the switch on the base strip; HostControl is placed only
            ' when the switch goes ahead.
            If Args.Cancel Then
                e.Cancel = True
            Else
                If Not Args.HostControl Is Nothing Then
                    SetControl(e.NewValue, Args.HostControl)
                End If
            End If
            ResumeLayout()
        End Sub

        Sub SetControl(ByVal TabItem As SuperTabItem, ByVal HostControl As System.Windows.Forms.Control)

            ' With no BaseControl set, the host control is left where it is.
            If Not BaseControl Is Nothing Then

                HostControl.Parent = BaseControl.Parent
                HostControl.Anchor = BaseControl.Anchor
                HostControl.Location = BaseControl.Location
                HostControl.Size = BaseControl.Size

            End If
        End Sub

        ''' <summary>
        ''' Raised after the base strip has completed the switch, so it only reports the old and new
        ''' items.
        ''' </summary>
        Private Sub Tab_SelectedTabChanged(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangedEventArgs) Handles Me.SelectedTabChanged

            Dim Args As New TabChangeEventArgs(e.OldValue, e.NewValue)
            DoAfterTabChange(Args)
        End Sub

        Private Sub DoBeforeTabChange(ByVal Args As TabChangeBeforeEventArgs)
            ' An exception from a handler is reported through cc.Do.Msg instead of propagating;
            ' any Cancel or HostControl set before the throw still takes effect.
            Try
                RaiseEvent BeforeTabChange(Me, Args)
            Catch ex As Exception
                cc.[Do].Msg("Tab.DoBeforeTabChange", ex)
            End Try

        End Sub

        Private Sub DoAfterTabChange(ByVal Args As TabChangeEventArgs)
            ' Handler exceptions here are likewise reported and swallowed, so the completed switch
            ' is not disturbed.
            Try
                RaiseEvent AfterTabChange(Me, Args)

            Catch ex As Exception
                cc.[Do].Msg("Tab.DoAfterTabChange", ex)
            End Try


        End Sub
        Event BeforeTabChange(ByVal sender As Object, ByVal e As TabChangeBeforeEventArgs)
        Event AfterTabChange(ByVal sender As Object, ByVal e As TabChangeEventArgs)


    End Class


    ''' <summary>
    ''' Carries the outgoing and incoming tab items; either may be Nothing.
    ''' </summary>
    Public Class TabChangeEventArgs
        Inherits EventArgs

        Public ReadOnly OldTabItem As SuperTabItem
        Public ReadOnly NewTabItem As SuperTabItem

        Sub New(ByVal OldTabItem As SuperTabItem, ByVal NewTabItem As SuperTabItem)
            Me.OldTabItem = OldTabItem
            Me.NewTabItem = NewTabItem
        End Sub

        ReadOnly Property OldTabIndex() As Integer
            Get
                ' Position within the parent's SubItems, or -1 when the item or its parent is
                ' missing.
                If OldTabItem IsNot Nothing AndAlso OldTabItem.Parent IsNot Nothing Then
                    Return OldTabItem.Parent.SubItems.IndexOf(OldTabItem)
                Else
                    Return -1
                End If
            End Get
        End Property

        ReadOnly Property NewTabIndex() As Integer
            Get
                If NewTabItem IsNot Nothing AndAlso NewTabItem.Parent IsNot Nothing Then
                    Return NewTabItem.Parent.SubItems.IndexOf(NewTabItem)
                Else
                    Return -1
                End If

            End Get
        End Property

    End Class


    ''' <summary>
    ''' Handlers set Cancel to veto the switch, or set HostControl to have it laid over BaseControl.
    ''' </summary>
    Public Class TabChangeBeforeEventArgs
        Inherits TabChangeEventArgs

        Sub New(ByVal OldTabItem As SuperTabItem, ByVal NewTabItem As SuperTabItem)
            MyBase.New(OldTabItem, NewTabItem)
        End Sub

        Public HostControl As System.Windows.Forms.Control
        Public Cancel As Boolean

    End Class
End Namespace
