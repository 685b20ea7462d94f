' Stand-in for DevComponents DotNetBar, written for this code base: the item model.
' An item (BaseItem and its kinds) is a component with sub-items. Inside a bar or panel it shows as a
' WinForms control (its view: a flat button, a flow panel, a combo box, a hosted control); its
' sub-items open as a ContextMenuStrip. Clicks raise the item's Click and the host's ItemClick.
Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    Friend Module Markup
        ''' <summary>Markup text as plain text: &lt;br&gt; becomes a line break, other tags go.</summary>
        Friend Function Strip(ByVal Text As String) As String
            If String.IsNullOrEmpty(Text) Then Return ""
            Dim s As String = System.Text.RegularExpressions.Regex.Replace(Text, "<br\s*/?>", vbCrLf, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            s = System.Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", "")
            Return s.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&nbsp;", " ").Replace("&amp;", "&")
        End Function

        Friend ReadOnly Tips As New ToolTip()

        ''' <summary>Disposes a closed menu once the events of its closing (a click on an entry) have run.</summary>
        Friend Sub DisposeLater(ByVal Menu As ToolStripDropDown)
            If Menu.IsHandleCreated Then
                Menu.BeginInvoke(New MethodInvoker(AddressOf Menu.Dispose))
            Else
                Menu.Dispose()
            End If
        End Sub

        ''' <summary>Shows the controls of the items in Items, in their order, inside Host.</summary>
        Friend Sub SyncViews(ByVal Host As Control, ByVal Items As IEnumerable(Of BaseItem), ByVal Shown As List(Of Control))
            Dim Wanted As New List(Of Control)
            For Each Item As BaseItem In Items
                Dim View As Control = Item.GetView()
                If View IsNot Nothing AndAlso Not Wanted.Contains(View) Then Wanted.Add(View)
            Next
            Host.SuspendLayout()
            For Each Old As Control In Shown
                If Not Wanted.Contains(Old) AndAlso Old.Parent Is Host Then Host.Controls.Remove(Old)
            Next
            For i As Integer = 0 To Wanted.Count - 1
                If Wanted(i).Parent IsNot Host Then Host.Controls.Add(Wanted(i))
                Host.Controls.SetChildIndex(Wanted(i), i)
            Next
            Shown.Clear()
            Shown.AddRange(Wanted)
            Host.ResumeLayout(True)
        End Sub

        ''' <summary>Adds menu entries for the visible items to Target.</summary>
        Friend Sub FillMenu(ByVal Target As ToolStripItemCollection, ByVal Items As IEnumerable(Of BaseItem))
            For Each Item As BaseItem In Items
                If Not Item.Visible Then Continue For
                If Item.BeginGroup AndAlso Target.Count > 0 Then Target.Add(New ToolStripSeparator())
                Item.AddMenuItems(Target)
            Next
        End Sub

        ''' <summary>Keeps a drop-down open when the clicked entry's item does not collapse on click.</summary>
        Friend Sub MenuClosing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs)
            If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then Return
            Dim DropDown As ToolStripDropDown = DirectCast(sender, ToolStripDropDown)
            Dim Entry As ToolStripItem = DropDown.GetItemAt(DropDown.PointToClient(Cursor.Position))
            Dim Item As BaseItem = If(Entry Is Nothing, Nothing, TryCast(Entry.Tag, BaseItem))
            If Item IsNot Nothing AndAlso Not Item.AutoCollapseOnClick Then e.Cancel = True
        End Sub

        Friend Function ImageRelation(ByVal Position As eImagePosition) As TextImageRelation
            Select Case Position
                Case eImagePosition.Right : Return TextImageRelation.TextBeforeImage
                Case eImagePosition.Top : Return TextImageRelation.ImageAboveText
                Case eImagePosition.Bottom : Return TextImageRelation.TextAboveImage
                Case Else : Return TextImageRelation.ImageBeforeText
            End Select
        End Function
    End Module

    ''' <summary>The controls that show items: they are told when their items change.</summary>
    Friend Interface IItemHost
        Sub ItemsChanged()
        Sub OnItemClick(ByVal Item As BaseItem)
    End Interface

    ''' <summary>Items of a bar, panel or item; setting an item's Parent on the way in and out.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Friend ReadOnly Owner As BaseItem
        Friend Event ItemAdded(ByVal Item As BaseItem)
        Friend Event ItemRemoved(ByVal Item As BaseItem, ByVal Index As Integer)

        Friend Sub New(ByVal Owner As BaseItem)
            Me.Owner = Owner
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As BaseItem
            Get
                Dim i As Integer = IndexOf(Name)
                If i < 0 Then Return Nothing
                Return Me(i)
            End Get
        End Property

        Public Overloads Function Contains(ByVal Name As String) As Boolean
            Return IndexOf(Name) >= 0
        End Function

        Public Overloads Function IndexOf(ByVal Name As String) As Integer
            For i As Integer = 0 To Count - 1
                If Me(i).Name = Name Then Return i
            Next
            Return -1
        End Function

        Public Overloads Function Add(ByVal Item As BaseItem) As Integer
            MyBase.Add(Item)
            Return Count - 1
        End Function

        ''' <summary>Inserts the item at Index.</summary>
        Public Overloads Sub Add(ByVal Item As BaseItem, ByVal Index As Integer)
            Insert(Math.Min(Math.Max(Index, 0), Count), Item)
        End Sub

        Public Sub AddRange(ByVal Items As BaseItem())
            For Each i As BaseItem In Items
                Add(i)
            Next
        End Sub

        Public Overloads Sub Remove(ByVal Index As Integer)
            RemoveAt(Index)
        End Sub

        Public Overloads Sub Remove(ByVal Name As String)
            Dim i As Integer = IndexOf(Name)
            If i >= 0 Then RemoveAt(i)
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
            If item.mParent IsNot Nothing AndAlso item.mParent IsNot Owner Then item.mParent.SubItems.Remove(item)
            MyBase.InsertItem(index, item)
            item.mParent = Owner
            RaiseEvent ItemAdded(item)
            Owner.OnSubItemsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As BaseItem = Me(index)
            MyBase.RemoveItem(index)
            If item.mParent Is Owner Then item.mParent = Nothing
            RaiseEvent ItemRemoved(item, index)
            Owner.OnSubItemsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            Dim Old As New List(Of BaseItem)(Me)
            MyBase.ClearItems()
            For i As Integer = 0 To Old.Count - 1
                If Old(i).mParent Is Owner Then Old(i).mParent = Nothing
                RaiseEvent ItemRemoved(Old(i), i)
            Next
            Owner.OnSubItemsChanged()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As BaseItem)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>Base of all items: name, text, state, sub-items, click.</summary>
    <ToolboxItem(False), DesignTimeVisible(False), DefaultEvent("Click")>
    Public Class BaseItem
        Inherits Component
        Implements ICloneable

        Friend mParent As BaseItem
        Friend mHost As IItemHost
        Friend mView As Control
        Private ReadOnly mSubItems As SubItemsCollection
        Private mText As String = ""
        Private mEnabled As Boolean = True
        Private mVisible As Boolean = True
        Private mTooltip As String = ""
        Private mSize As Size

        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event EnabledChanged As EventHandler
        Public Event VisibleChanged As EventHandler
        Public Event TextChanged As EventHandler

        Public Sub New()
            mSubItems = New SubItemsCollection(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property AutoCollapseOnClick As Boolean = True
        Public Property Stretch As Boolean
        Public Property ItemAlignment As eItemAlignment
        Public Property Style As eDotNetBarStyle

        Public Overridable Property Text As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                If mText = value Then Return
                mText = value
                UpdateView()
                RaiseEvent TextChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                If mEnabled = value Then Return
                mEnabled = value
                UpdateView()
                RaiseEvent EnabledChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                If mVisible = value Then Return
                mVisible = value
                UpdateView()
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return mTooltip
            End Get
            Set(ByVal value As String)
                mTooltip = If(value, "")
                UpdateView()
            End Set
        End Property

        Private mBeginGroup As Boolean
        Public Property BeginGroup As Boolean
            Get
                Return mBeginGroup
            End Get
            Set(ByVal value As Boolean)
                mBeginGroup = value
                UpdateView()
            End Set
        End Property

        Private mMinimumSize As Size
        Public Property MinimumSize As Size
            Get
                Return mMinimumSize
            End Get
            Set(ByVal value As Size)
                mMinimumSize = value
                UpdateView()
            End Set
        End Property

        ''' <summary>The size shown: that of the item's control once it is shown, else the size set.</summary>
        Public Overridable Property Size As Size
            Get
                If mView IsNot Nothing AndAlso mView.Parent IsNot Nothing Then Return mView.Size
                If Not mSize.IsEmpty Then Return mSize
                Return mMinimumSize
            End Get
            Set(ByVal value As Size)
                mSize = value
                UpdateView()
            End Set
        End Property

        Friend ReadOnly Property SetSize As Size
            Get
                Return mSize
            End Get
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return mSubItems
            End Get
        End Property

        Public ReadOnly Property Parent As BaseItem
            Get
                Return mParent
            End Get
        End Property

        ''' <summary>The control that shows this item's top-level parent.</summary>
        Public ReadOnly Property ContainerControl As Object
            Get
                Dim i As BaseItem = Me
                Do While i IsNot Nothing
                    If i.mHost IsNot Nothing Then Return i.mHost
                    i = i.mParent
                Loop
                Return Nothing
            End Get
        End Property

        Public Overridable Property Expanded As Boolean

        Public Sub RaiseClick()
            OnClick(EventArgs.Empty)
        End Sub

        ''' <summary>Raises Click, then the ItemClick of the bar that shows the item.</summary>
        Protected Overridable Sub OnClick(ByVal e As EventArgs)
            RaiseEvent Click(Me, e)
            Dim Host As IItemHost = TryCast(ContainerControl, IItemHost)
            If Host IsNot Nothing Then Host.OnItemClick(Me)
        End Sub

        Protected Overridable Sub OnDoubleClick(ByVal e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub

        Friend Sub RaiseDoubleClick()
            If mEnabled Then OnDoubleClick(EventArgs.Empty)
        End Sub

        ''' <summary>The user clicked the item's control or menu entry.</summary>
        Friend Overridable Sub PerformUserClick(ByVal View As Control)
            If mEnabled Then OnClick(EventArgs.Empty)
        End Sub

        Public Sub Refresh()
            UpdateView()
        End Sub

        ''' <summary>A copy of the item with its settings and copies of its sub-items.</summary>
        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Dim c As BaseItem = DirectCast(Activator.CreateInstance(Me.GetType()), BaseItem)
            CopyTo(c)
            Return c
        End Function

        Protected Overridable Sub CopyTo(ByVal c As BaseItem)
            c.Name = Name : c.Text = Text : c.Tooltip = Tooltip : c.Tag = Tag
            c.Enabled = Enabled : c.Visible = Visible : c.BeginGroup = BeginGroup
            c.AutoCollapseOnClick = AutoCollapseOnClick : c.MinimumSize = MinimumSize
            c.Stretch = Stretch : c.ItemAlignment = ItemAlignment : c.Style = Style
            For Each s As BaseItem In SubItems
                c.SubItems.Add(DirectCast(s.Clone(), BaseItem))
            Next
        End Sub

        '--- how the item shows -------------------------------------------------------------------

        Friend Function GetView() As Control
            If mView Is Nothing Then
                mView = CreateView()
                If mView Is Nothing Then Return Nothing
            End If
            UpdateView()
            Return mView
        End Function

        ''' <summary>The control that shows the item in a bar or panel.</summary>
        Friend Overridable Function CreateView() As Control
            Return New ItemButton(Me)
        End Function

        ''' <summary>Brings the item's control in line with the item's settings.</summary>
        Friend Overridable Sub UpdateView()
            If mView Is Nothing Then Return
            mView.Visible = mVisible
            mView.Enabled = mEnabled
            Dim Button As ItemButton = TryCast(mView, ItemButton)
            If Button IsNot Nothing Then Button.UpdateFrom(Me)
        End Sub

        ''' <summary>Text shown on the item's button: plain text of the markup.</summary>
        Friend Overridable ReadOnly Property DisplayText As String
            Get
                Return Markup.Strip(Text)
            End Get
        End Property

        Friend Overridable ReadOnly Property DisplayImage As Image
            Get
                Return Nothing
            End Get
        End Property

        Friend Overridable ReadOnly Property IsChecked As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>The menu entry for the item; containers give their sub-items' entries.</summary>
        Friend Overridable Sub AddMenuItems(ByVal Target As ToolStripItemCollection)
            Dim Text As String = DisplayText
            If Text = "" Then Text = Tooltip
            Dim Entry As New ToolStripMenuItem(Text, DisplayImage)
            Entry.Tag = Me
            Entry.Enabled = mEnabled
            Entry.Checked = IsChecked
            If Text <> Tooltip Then Entry.ToolTipText = Tooltip
            AddHandler Entry.Click, Sub(s, e) PerformUserClick(Nothing)
            If SubItems.Count > 0 Then
                FillMenu(Entry.DropDownItems, SubItems)
                AddHandler Entry.DropDown.Closing, AddressOf MenuClosing
            End If
            Target.Add(Entry)
        End Sub

        ''' <summary>Called by the sub-items collection after a change.</summary>
        Friend Overridable Sub OnSubItemsChanged()
            If mHost IsNot Nothing Then mHost.ItemsChanged()
            UpdateView()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If mParent IsNot Nothing AndAlso mParent.SubItems.Contains(Me) Then mParent.SubItems.Remove(Me)
                If mView IsNot Nothing AndAlso Not TypeOf Me Is ControlContainerItem Then mView.Dispose()
                mView = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The flat button that shows an item in a bar or panel.</summary>
    <ToolboxItem(False)>
    Friend Class ItemButton
        Inherits Button

        Friend ReadOnly Item As BaseItem

        Public Sub New(ByVal Item As BaseItem)
            Me.Item = Item
            FlatStyle = FlatStyle.Flat
            FlatAppearance.BorderSize = 0
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            TabStop = False
            Margin = New Padding(1)
            Padding = New Padding(2)
            UseVisualStyleBackColor = False
            BackColor = Color.Transparent
            SetStyle(ControlStyles.Selectable, False)
            SetStyle(ControlStyles.StandardDoubleClick, True)
        End Sub

        Friend Overridable Sub UpdateFrom(ByVal Item As BaseItem)
            Dim t As String = Item.DisplayText
            If Item.SubItems.Count > 0 AndAlso TypeOf Item Is PopupItem Then t &= " " & ChrW(&H25BE)
            Text = t
            Image = Item.DisplayImage
            Dim b As ButtonItem = TryCast(Item, ButtonItem)
            If b IsNot Nothing Then
                TextImageRelation = ImageRelation(b.ImagePosition)
                If Not b.ForeColor.IsEmpty Then ForeColor = b.ForeColor
                Dim Style As FontStyle = FontStyle.Regular
                If b.FontBold Then Style = Style Or FontStyle.Bold
                If b.FontItalic Then Style = Style Or FontStyle.Italic
                If b.FontUnderline Then Style = Style Or FontStyle.Underline
                If Font.Style <> Style Then Font = New Font(Font, Style)
                If Not b.FixedSize.IsEmpty Then
                    AutoSize = False
                    Size = b.FixedSize
                End If
            End If
            If Not Item.SetSize.IsEmpty Then
                AutoSize = False
                Size = Item.SetSize
            End If
            MinimumSize = Item.MinimumSize
            FlatAppearance.BorderSize = If(Item.IsChecked, 1, 0)
            FlatAppearance.BorderColor = SystemColors.Highlight
            If Item.IsChecked Then
                BackColor = SystemColors.GradientInactiveCaption
            ElseIf TypeOf Item IsNot Metro.MetroTileItem Then
                BackColor = Color.Transparent
            End If
            Margin = New Padding(If(Item.BeginGroup, 6, 1), 1, 1, 1)
            Tips.SetToolTip(Me, If(Item.Tooltip <> "" AndAlso Item.Tooltip <> t, Item.Tooltip, Nothing))
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Item.PerformUserClick(Me)
        End Sub

        ''' <summary>Mono's Button raises Click at each mouse-up itself (so StandardClick stays off, or a click
        ''' counts twice); the second mouse-up of a double click also raises the item's DoubleClick.</summary>
        Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
            MyBase.OnMouseUp(mevent)
            If mevent.Button = MouseButtons.Left AndAlso mevent.Clicks = 2 Then Item.RaiseDoubleClick()
        End Sub
    End Class

    ''' <summary>An item with an image; base of buttons.</summary>
    Public Class ImageItem
        Inherits BaseItem
    End Class

    ''' <summary>An item that opens its sub-items as a drop-down menu.</summary>
    Public Class PopupItem
        Inherits ImageItem

        Private mPopup As ContextMenuStrip
        ''' <summary>The menu closed last: Mono's message loop may still hold it (its keyboard capture) until
        ''' another menu opens, so it is disposed only then.</summary>
        Private mClosedPopup As ContextMenuStrip

        Friend Event PopupClose As EventHandler

        ''' <summary>Opens the sub-items as a menu at a screen location.</summary>
        Public Sub Popup(ByVal Location As Point)
            ClosePopup()
            Dim Menu As New ContextMenuStrip()
            FillPopup(Menu)
            If Menu.Items.Count = 0 Then
                Menu.Dispose()
                Return
            End If
            AddHandler Menu.Closing, AddressOf MenuClosing
            AddHandler Menu.Closed, AddressOf Popup_Closed
            mPopup = Menu
            Menu.Show(Location)
            If mClosedPopup IsNot Nothing Then mClosedPopup.Dispose()
            mClosedPopup = Nothing
        End Sub

        Public Sub Popup(ByVal x As Integer, ByVal y As Integer)
            Popup(New Point(x, y))
        End Sub

        Friend Overridable Sub FillPopup(ByVal Menu As ContextMenuStrip)
            FillMenu(Menu.Items, SubItems)
        End Sub

        ''' <summary>Opens the menu under the item's control, or at the pointer.</summary>
        Friend Sub PopupBelow(ByVal View As Control)
            If View IsNot Nothing AndAlso View.IsHandleCreated Then
                Popup(View.PointToScreen(New Point(0, View.Height)))
            Else
                Popup(Cursor.Position)
            End If
        End Sub

        Public Sub ClosePopup()
            If mPopup IsNot Nothing Then
                Dim m As ContextMenuStrip = mPopup
                m.Close()
            End If
        End Sub

        Private Sub Popup_Closed(ByVal sender As Object, ByVal e As ToolStripDropDownClosedEventArgs)
            Dim m As ContextMenuStrip = DirectCast(sender, ContextMenuStrip)
            If m Is mPopup Then mPopup = Nothing
            RaiseEvent PopupClose(Me, EventArgs.Empty)
            ' Disposed once the next menu has opened, long after any click on its entries has run.
            mClosedPopup = m
        End Sub

        Public Overrides Property Expanded As Boolean
            Get
                Return mPopup IsNot Nothing AndAlso mPopup.Visible
            End Get
            Set(ByVal value As Boolean)
                If value = Expanded Then Return
                If value Then PopupBelow(mView) Else ClosePopup()
            End Set
        End Property

        Friend Function HasVisibleSubItems() As Boolean
            For Each i As BaseItem In SubItems
                If i.Visible Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>A button in a bar, menu or panel; with sub-items it opens them as a menu.</summary>
    Public Class ButtonItem
        Inherits PopupItem

        Private mImage As Image
        Private mChecked As Boolean
        Private mImagePosition As eImagePosition
        Private mButtonStyle As eButtonStyle

        Public Event CheckedChanged As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public Sub New(ByVal Name As String, ByVal Text As String)
            Me.Name = Name
            Me.Text = Text
        End Sub

        Public Property AutoCheckOnClick As Boolean
        Public Property AutoExpand As Boolean
        Public Property AutoExpandMenuItem As Boolean
        Public Property AutoExpandOnClick As Boolean
        Public Property ColorTable As eButtonColor
        Public Property Description As String = ""
        Public Property EnableMarkup As Boolean = True
        Public Property FontBold As Boolean
        Public Property FontItalic As Boolean
        Public Property FontUnderline As Boolean
        Public Property ForeColor As Color
        Public Property HoverImage As Image
        Public Property ImagePaddingHorizontal As Integer = 8
        Public Property ImagePaddingVertical As Integer = 6
        Public Property KeyTips As String = ""
        Public Property OptionGroup As String = ""
        Public Property RibbonWordWrap As Boolean = True
        Public Property SplitButton As Boolean
        Public Property FixedSize As Size

        Public Property Image As Image
            Get
                Return mImage
            End Get
            Set(ByVal value As Image)
                mImage = value
                UpdateView()
            End Set
        End Property

        Public Property ImagePosition As eImagePosition
            Get
                Return mImagePosition
            End Get
            Set(ByVal value As eImagePosition)
                mImagePosition = value
                UpdateView()
            End Set
        End Property

        Public Property ButtonStyle As eButtonStyle
            Get
                Return mButtonStyle
            End Get
            Set(ByVal value As eButtonStyle)
                mButtonStyle = value
                UpdateView()
            End Set
        End Property

        ''' <summary>Checked; in an option group, checking unchecks the other buttons of the group.</summary>
        Public Property Checked As Boolean
            Get
                Return mChecked
            End Get
            Set(ByVal value As Boolean)
                If mChecked = value Then Return
                mChecked = value
                If value AndAlso OptionGroup <> "" AndAlso Parent IsNot Nothing Then
                    For Each Other As BaseItem In Parent.SubItems
                        Dim b As ButtonItem = TryCast(Other, ButtonItem)
                        If b IsNot Nothing AndAlso b IsNot Me AndAlso b.OptionGroup = OptionGroup Then b.Checked = False
                    Next
                End If
                UpdateView()
                OnCheckedChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overridable Sub OnCheckedChanged(ByVal e As EventArgs)
            RaiseEvent CheckedChanged(Me, e)
        End Sub

        Friend Overrides ReadOnly Property IsChecked As Boolean
            Get
                Return mChecked
            End Get
        End Property

        Friend Overrides ReadOnly Property DisplayImage As Image
            Get
                Return mImage
            End Get
        End Property

        ''' <summary>In a bar a default-style button with an image shows the image only.</summary>
        Friend Overrides ReadOnly Property DisplayText As String
            Get
                If mButtonStyle = eButtonStyle.Default AndAlso mImage IsNot Nothing Then Return ""
                Return MyBase.DisplayText
            End Get
        End Property

        Friend Overrides Sub AddMenuItems(ByVal Target As ToolStripItemCollection)
            MyBase.AddMenuItems(Target)
            ' In a menu the text shows beside the image.
            Dim Entry As ToolStripItem = Target(Target.Count - 1)
            If Entry.Text = "" OrElse Entry.Text = Tooltip Then
                Dim t As String = Markup.Strip(Text)
                If t <> "" Then Entry.Text = t
            End If
        End Sub

        ''' <summary>Checks on click, then raises Click; sub-items open as a menu (a split button opens
        ''' them from its arrow only, unless it expands on click).</summary>
        Friend Overrides Sub PerformUserClick(ByVal View As Control)
            If Not Enabled Then Return
            Dim OnArrow As Boolean = SplitButton AndAlso View IsNot Nothing AndAlso View.PointToClient(Cursor.Position).X >= View.Width - 16
            If Not OnArrow Then
                If AutoCheckOnClick Then
                    If OptionGroup <> "" Then Checked = True Else Checked = Not Checked
                End If
                OnClick(EventArgs.Empty)
            End If
            If View IsNot Nothing AndAlso HasVisibleSubItems() AndAlso (Not SplitButton OrElse OnArrow OrElse AutoExpandOnClick) Then
                PopupBelow(View)
            End If
        End Sub

        Protected Overrides Sub CopyTo(ByVal c As BaseItem)
            MyBase.CopyTo(c)
            Dim b As ButtonItem = TryCast(c, ButtonItem)
            If b Is Nothing Then Return
            b.Image = Image : b.ImagePosition = ImagePosition : b.ButtonStyle = ButtonStyle
            b.AutoCheckOnClick = AutoCheckOnClick : b.Checked = Checked : b.OptionGroup = OptionGroup
            b.AutoExpandOnClick = AutoExpandOnClick : b.SplitButton = SplitButton : b.Description = Description
            b.ColorTable = ColorTable : b.FontBold = FontBold : b.FontItalic = FontItalic
            b.FontUnderline = FontUnderline : b.ForeColor = ForeColor : b.FixedSize = FixedSize
            b.ImagePaddingHorizontal = ImagePaddingHorizontal : b.ImagePaddingVertical = ImagePaddingVertical
        End Sub
    End Class

    ''' <summary>A group of items laid out in a row or a column inside a bar or panel.</summary>
    Public Class ItemContainer
        Inherits ImageItem

        Private mOrientation As eOrientation
        Private mMultiLine As Boolean
        Private ReadOnly Shown As New List(Of Control)

        Public Property ItemSpacing As Integer
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public Property TitleText As String = ""
        Public Property TitleVisible As Boolean
        Public ReadOnly Property TitleStyle As New ElementStyle
        Public ReadOnly Property BackgroundStyle As New ElementStyle

        Public Property LayoutOrientation As eOrientation
            Get
                Return mOrientation
            End Get
            Set(ByVal value As eOrientation)
                mOrientation = value
                UpdateView()
            End Set
        End Property

        Public Property MultiLine As Boolean
            Get
                Return mMultiLine
            End Get
            Set(ByVal value As Boolean)
                mMultiLine = value
                UpdateView()
            End Set
        End Property

        ''' <summary>The sub-item shown at a point of the hosting control, or Nothing.</summary>
        Public Function ItemAtLocation(ByVal x As Integer, ByVal y As Integer) As BaseItem
            Dim Host As Control = TryCast(ContainerControl, Control)
            If mView Is Nothing OrElse Host Is Nothing Then Return Nothing
            Dim p As Point = mView.PointToClient(Host.PointToScreen(New Point(x, y)))
            For Each i As BaseItem In SubItems
                If i.mView IsNot Nothing AndAlso i.mView.Visible AndAlso i.mView.Bounds.Contains(p) Then Return i
            Next
            Return Nothing
        End Function

        Friend Overrides Function CreateView() As Control
            Dim p As New FlowLayoutPanel()
            p.AutoSize = True
            p.AutoSizeMode = AutoSizeMode.GrowAndShrink
            p.Margin = New Padding(1)
            p.Padding = New Padding(0)
            p.BackColor = Color.Transparent
            Return p
        End Function

        Friend Overrides Sub UpdateView()
            If mView Is Nothing Then Return
            Dim p As FlowLayoutPanel = DirectCast(mView, FlowLayoutPanel)
            p.FlowDirection = If(mOrientation = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            p.WrapContents = mMultiLine
            p.Visible = Visible
            p.Enabled = Enabled
            p.Margin = New Padding(If(BeginGroup, 6, 1), 1, 1, 1)
            SyncViews(p, SubItems, Shown)
            FitToHost()
        End Sub

        ''' <summary>A multi-line container wraps at the edge of the control that shows it.</summary>
        Friend Sub FitToHost()
            If mView Is Nothing OrElse Not mMultiLine OrElse mView.Parent Is Nothing Then Return
            Dim c As Size = mView.Parent.ClientSize
            Dim m As Size = If(mOrientation = eOrientation.Vertical, New Size(0, Math.Max(c.Height - 4, 20)), New Size(Math.Max(c.Width - 4, 20), 0))
            If mView.MaximumSize <> m Then mView.MaximumSize = m
        End Sub

        ''' <summary>In a menu the container gives its title (if shown) and its sub-items' entries.</summary>
        Friend Overrides Sub AddMenuItems(ByVal Target As ToolStripItemCollection)
            If TitleVisible AndAlso TitleText <> "" Then
                If Target.Count > 0 Then Target.Add(New ToolStripSeparator())
                Target.Add(New ToolStripLabel(Markup.Strip(TitleText)) With {.ForeColor = SystemColors.GrayText})
            End If
            FillMenu(Target, SubItems)
        End Sub
    End Class

    ''' <summary>An item that shows a WinForms control.</summary>
    Public Class ControlContainerItem
        Inherits ImageItem

        Private mControl As Control

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public Property AllowItemResize As Boolean = True
        Public Property MenuVisibility As eMenuVisibility

        Public Property Control As Control
            Get
                Return mControl
            End Get
            Set(ByVal value As Control)
                Dim Old As Control = mControl
                mControl = value
                mView = Nothing
                If Old IsNot Nothing AndAlso Old.Parent IsNot Nothing Then Old.Parent.Controls.Remove(Old)
                If mHost IsNot Nothing Then mHost.ItemsChanged()
                Dim Host As IItemHost = TryCast(ContainerControl, IItemHost)
                If Host IsNot Nothing Then Host.ItemsChanged()
                If mParent IsNot Nothing AndAlso mParent.mView IsNot Nothing Then mParent.UpdateView()
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Return mControl
        End Function

        Friend Overrides Sub UpdateView()
            If mView Is Nothing Then Return
            mView.Visible = Visible
            If Not SetSize.IsEmpty Then mView.Size = SetSize
        End Sub

        Friend Overrides Sub AddMenuItems(ByVal Target As ToolStripItemCollection)
        End Sub
    End Class

    ''' <summary>A combo box in a bar; its ComboBoxEx holds the list.</summary>
    Public Class ComboBoxItem
        Inherits ImageItem

        Private WithEvents mCombo As New Controls.ComboBoxEx()

        Public Event SelectedIndexChanged As EventHandler
        Public Event LostFocus As EventHandler

        Public Sub New()
            mCombo.DropDownStyle = ComboBoxStyle.DropDownList
            mCombo.Width = 100
        End Sub

        Public ReadOnly Property ComboBoxEx As Controls.ComboBoxEx
            Get
                Return mCombo
            End Get
        End Property

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return mCombo.Items
            End Get
        End Property

        Public Property ComboWidth As Integer
            Get
                Return mCombo.Width
            End Get
            Set(ByVal value As Integer)
                mCombo.Width = value
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return mCombo.DisplayMember
            End Get
            Set(ByVal value As String)
                mCombo.DisplayMember = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return mCombo.DropDownHeight
            End Get
            Set(ByVal value As Integer)
                mCombo.DropDownHeight = value
            End Set
        End Property

        Public Property DropDownStyle As ComboBoxStyle
            Get
                Return mCombo.DropDownStyle
            End Get
            Set(ByVal value As ComboBoxStyle)
                mCombo.DropDownStyle = value
            End Set
        End Property

        Public Property DropDownWidth As Integer
            Get
                Return mCombo.DropDownWidth
            End Get
            Set(ByVal value As Integer)
                mCombo.DropDownWidth = value
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return mCombo.ItemHeight
            End Get
            Set(ByVal value As Integer)
                mCombo.ItemHeight = value
            End Set
        End Property

        Private mFontCombo As Boolean
        ''' <summary>Fills the list with the names of the installed fonts.</summary>
        Public Property FontCombo As Boolean
            Get
                Return mFontCombo
            End Get
            Set(ByVal value As Boolean)
                mFontCombo = value
                If value AndAlso mCombo.Items.Count = 0 Then
                    For Each f As FontFamily In FontFamily.Families
                        mCombo.Items.Add(f.Name)
                    Next
                    mCombo.DropDownStyle = ComboBoxStyle.DropDown
                End If
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return mCombo.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                mCombo.SelectedIndex = value
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return mCombo.SelectedItem
            End Get
            Set(ByVal value As Object)
                mCombo.SelectedItem = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return mCombo.Text
            End Get
            Set(ByVal value As String)
                mCombo.Text = value
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Return mCombo
        End Function

        Friend Overrides Sub UpdateView()
            mCombo.Visible = Visible
            mCombo.Enabled = Enabled
            Tips.SetToolTip(mCombo, If(Tooltip = "", Nothing, Tooltip))
        End Sub

        Friend Overrides Sub AddMenuItems(ByVal Target As ToolStripItemCollection)
        End Sub

        ''' <summary>A choice in the list counts as a click on the item.</summary>
        Private Sub mCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles mCombo.SelectionChangeCommitted
            If Enabled Then OnClick(EventArgs.Empty)
        End Sub

        Private Sub mCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mCombo.SelectedIndexChanged
            RaiseEvent SelectedIndexChanged(Me, e)
        End Sub

        Private Sub mCombo_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mCombo.LostFocus
            RaiseEvent LostFocus(Me, e)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            If disposing Then mCombo.Dispose()
        End Sub
    End Class

End Namespace
