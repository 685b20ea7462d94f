' Stand-in for DevComponents DotNetBar, written for this code base: the colour picker item, the
' radial menu and the Metro form and tiles.
Namespace DevComponents.DotNetBar

    ''' <summary>A colour swatch in a colour picker's drop-down.</summary>
    Public Class ColorItem
        Inherits BaseItem

        Public Property Color As Color

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String, ByVal Text As String, ByVal Color As Color)
            Me.Name = Name
            Me.Text = Text
            Me.Color = Color
        End Sub

        Friend Overrides ReadOnly Property DisplayImage As Image
            Get
                Dim b As New Bitmap(16, 16)
                Using g As Graphics = Graphics.FromImage(b), Brush As New SolidBrush(Color)
                    g.FillRectangle(Brush, 1, 1, 14, 14)
                    g.DrawRectangle(Pens.Gray, 1, 1, 13, 13)
                End Using
                Return b
            End Get
        End Property

        ''' <summary>Choosing the swatch sets the picker's colour, then raises Click.</summary>
        Friend Overrides Sub PerformUserClick(ByVal View As Control)
            Dim i As BaseItem = Parent
            Do While i IsNot Nothing AndAlso TypeOf i IsNot ColorPickerDropDown
                i = i.Parent
            Loop
            If i IsNot Nothing Then DirectCast(i, ColorPickerDropDown).SelectedColor = Color
            MyBase.PerformUserClick(View)
        End Sub
    End Class

    ''' <summary>A split button that picks a colour: its drop-down holds the standard colours and a
    ''' "More colors" entry that opens the colour dialog; the chosen colour shows as a bar on the image.</summary>
    Public Class ColorPickerDropDown
        Inherits ButtonItem

        Private mColor As Color
        Private ReadOnly Palette As New ItemContainer()
        Private ReadOnly MoreColors As New ButtonItem("", "More Colors...")

        Public Event SelectedColorChanged As EventHandler

        Public Sub New()
            SplitButton = True
            Palette.TitleVisible = True
            Palette.TitleText = "Standard Colors"
            For Each c As Color In {Color.Black, Color.White, Color.Gray, Color.DarkRed, Color.Red, Color.Orange, Color.Yellow, Color.Lime,
                                    Color.Green, Color.Cyan, Color.Blue, Color.DarkBlue, Color.Purple, Color.Magenta, Color.Brown, Color.Pink}
                Palette.SubItems.Add(New ColorItem("", c.Name, c))
            Next
            MoreColors.BeginGroup = True
            AddHandler MoreColors.Click, AddressOf MoreColors_Click
            SubItems.Add(Palette)
            SubItems.Add(MoreColors)
        End Sub

        Public Property SelectedColorImageRectangle As Rectangle = New Rectangle(0, 13, 16, 3)

        Public Property DisplayMoreColors As Boolean
            Get
                Return MoreColors.Visible
            End Get
            Set(ByVal value As Boolean)
                MoreColors.Visible = value
            End Set
        End Property

        Public Property SelectedColor As Color
            Get
                Return mColor
            End Get
            Set(ByVal value As Color)
                mColor = value
                UpdateView()
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Overrides Sub FillPopup(ByVal Menu As ContextMenuStrip)
            Palette.TitleText = LocalizationKeys.Localize("colorpicker_standardcolorslabel", "Standard Colors")
            MoreColors.Text = LocalizationKeys.Localize("colorpicker_morecolors", "More Colors...")
            MyBase.FillPopup(Menu)
        End Sub

        Private Sub MoreColors_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using d As New ColorDialog()
                d.Color = mColor
                If d.ShowDialog() = DialogResult.OK Then
                    SelectedColor = d.Color
                    RaiseClick()
                End If
            End Using
        End Sub

        ''' <summary>The image with the selected colour painted into SelectedColorImageRectangle.</summary>
        Friend Overrides ReadOnly Property DisplayImage As Image
            Get
                Dim Img As Image = MyBase.DisplayImage
                If Img Is Nothing OrElse mColor.IsEmpty OrElse SelectedColorImageRectangle.IsEmpty Then Return Img
                Dim b As New Bitmap(Img)
                Using g As Graphics = Graphics.FromImage(b), Brush As New SolidBrush(mColor)
                    g.FillRectangle(Brush, SelectedColorImageRectangle)
                End Using
                Return b
            End Get
        End Property
    End Class

    ''' <summary>An entry of a RadialMenu.</summary>
    Public Class RadialMenuItem
        Inherits BaseItem

        Public Property Symbol As String = ""
        Public Property Image As Image

        Friend Overrides ReadOnly Property DisplayImage As Image
            Get
                Return Image
            End Get
        End Property
    End Class

    ''' <summary>A round button; a click opens its items as a menu around the pointer.</summary>
    Public Class RadialMenu
        Inherits Control
        Implements IItemHost

        Private ReadOnly RootItem As New PopupItem()

        Public Event ItemClick As EventHandler

        Public Sub New()
            RootItem.mHost = Me
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint, True)
            Size = New Size(28, 28)
            AddHandler RootItem.PopupClose, Sub() OnMenuClosed(EventArgs.Empty)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return RootItem.SubItems
            End Get
        End Property

        Public Property Symbol As String = ""
        Public Property Image As Image

        Public Property IsOpen As Boolean
            Get
                Return RootItem.Expanded
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    RootItem.Popup(Cursor.Position)
                Else
                    RootItem.ClosePopup()
                End If
            End Set
        End Property

        ''' <summary>The menu closed (or is to close): makes sure it is closed.</summary>
        Protected Overridable Sub OnMenuClosed(ByVal e As EventArgs)
            If RootItem.Expanded Then RootItem.ClosePopup()
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            IsOpen = Not IsOpen
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim d As Integer = Math.Min(Width, Height) - 2
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using p As New Pen(SystemColors.Highlight, 2)
                e.Graphics.DrawEllipse(p, 1, 1, d - 1, d - 1)
            End Using
            If Image IsNot Nothing Then
                e.Graphics.DrawImage(Image, (Width - Image.Width) \ 2, (Height - Image.Height) \ 2)
            Else
                TextRenderer.DrawText(e.Graphics, ChrW(&H2630), Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub

        Private Sub ItemsChanged() Implements IItemHost.ItemsChanged
            Invalidate()
        End Sub

        Private Sub OnItemClick(ByVal Item As BaseItem) Implements IItemHost.OnItemClick
            RaiseEvent ItemClick(Item, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>The Metro application form: a WinForms form.</summary>
    Public Class MetroAppForm
        Inherits Form
    End Class

    ''' <summary>A frame of a tile; its effective style gives the tile's colours.</summary>
    Public Class MetroTileFrame
        Friend ReadOnly Tile As MetroTileItem
        Friend Sub New(ByVal Tile As MetroTileItem)
            Me.Tile = Tile
        End Sub

        Public ReadOnly Property EffectiveStyle As ElementStyle
            Get
                Dim s As New ElementStyle()
                s.BackColor = MetroTileItem.ColorOf(Tile.TileColor)
                s.TextColor = Color.White
                Return s
            End Get
        End Property
    End Class

    Public Class MetroTileFrameCollection
        Inherits System.Collections.ObjectModel.Collection(Of MetroTileFrame)
    End Class

    ''' <summary>A tile: a large coloured button with image and text, checked by code.</summary>
    Public Class MetroTileItem
        Inherits ImageItem

        Private mChecked As Boolean
        Private mImage As Image
        Private mTileColor As eMetroTileColor
        Private ReadOnly mFrames As New MetroTileFrameCollection()

        Public Event CheckedChanged As EventHandler

        Public Sub New()
            mFrames.Add(New MetroTileFrame(Me))
        End Sub

        Public Sub New(ByVal Name As String, ByVal Text As String)
            Me.New()
            Me.Name = Name
            Me.Text = Text
        End Sub

        Private Shared ReadOnly TileSize As New Size(150, 80)

        Public ReadOnly Property Frames As MetroTileFrameCollection
            Get
                Return mFrames
            End Get
        End Property

        ''' <summary>The colour of each tile colour; every value has its own.</summary>
        Friend Shared Function ColorOf(ByVal c As eMetroTileColor) As Color
            Select Case c
                Case eMetroTileColor.Blue : Return Color.FromArgb(43, 87, 151)
                Case eMetroTileColor.Green : Return Color.FromArgb(0, 138, 0)
                Case eMetroTileColor.Orange : Return Color.FromArgb(227, 162, 26)
                Case eMetroTileColor.Magenta : Return Color.FromArgb(216, 0, 115)
                Case eMetroTileColor.Teal : Return Color.FromArgb(0, 171, 169)
                Case eMetroTileColor.Olive : Return Color.FromArgb(109, 135, 100)
                Case eMetroTileColor.Maroon : Return Color.FromArgb(162, 0, 37)
                Case eMetroTileColor.Plum : Return Color.FromArgb(142, 68, 173)
                Case eMetroTileColor.Coffee : Return Color.FromArgb(130, 90, 44)
                Case eMetroTileColor.Gray : Return Color.FromArgb(96, 96, 96)
                Case Else : Return Color.FromArgb(27, 161, 226)
            End Select
        End Function

        Public Property TileColor As eMetroTileColor
            Get
                Return mTileColor
            End Get
            Set(ByVal value As eMetroTileColor)
                mTileColor = value
                UpdateView()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return mImage
            End Get
            Set(ByVal value As Image)
                mImage = value
                UpdateView()
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return mChecked
            End Get
            Set(ByVal value As Boolean)
                If mChecked = value Then Return
                Dim Old As Boolean = mChecked
                mChecked = value
                UpdateView()
                OnCheckedChanged(Old, value)
            End Set
        End Property

        Protected Overridable Sub OnCheckedChanged(ByVal oldValue As Boolean, ByVal newValue As Boolean)
            OnCheckedChanged(EventArgs.Empty)
        End Sub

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

        Friend Overrides Function CreateView() As Control
            Dim b As New ItemButton(Me)
            b.AutoSize = False
            b.TextImageRelation = TextImageRelation.ImageAboveText
            b.ForeColor = Color.White
            b.Margin = New Padding(3)
            Return b
        End Function

        Friend Overrides Sub UpdateView()
            MyBase.UpdateView()
            If mView Is Nothing Then Return
            Dim b As ItemButton = DirectCast(mView, ItemButton)
            b.AutoSize = False
            b.Size = If(SetSize.IsEmpty, TileSize, SetSize)
            b.TextImageRelation = TextImageRelation.ImageAboveText
            b.BackColor = ColorOf(mTileColor)
            b.ForeColor = Color.White
            b.FlatAppearance.BorderSize = If(mChecked, 3, 0)
            b.FlatAppearance.BorderColor = Color.White
            b.Margin = New Padding(3)
        End Sub
    End Class

End Namespace
