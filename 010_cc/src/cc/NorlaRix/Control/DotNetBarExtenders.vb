' Two DotNetBar controls are extended here: a button with an optional border, a bold switch, a
' style preset and a set of built-in images, and a crumb bar that shows a tree of Data.Dir
' folders. The button applies its preset lazily on paint, using IsFilled to apply it once per
' style change. The crumb bar is loaded by SetData with the root and its direct children, loads
' deeper levels only when an item is about to be selected, and relays each selection through a
' cancellable before-event and an after-event.
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control

Public Class DCButtonX : Inherits DevComponents.DotNetBar.ButtonX
    Enum StyleTypes
        [Empty]
        Microsoft
        ' the styles of 007's designers; like Empty, they keep the button as set
        Normal
        Command
        EmbossedWait
        Image
        VB6SmallControls
    End Enum

    Enum PredefinedImages
        [Empty]
        [NoImage]
        Refresh24is
        Preview24i
        Preview24is
        Print24i
        Print24is
        Save24i
        Save24is
        ' the images of 007's designers: None, Accept and Play keep the image set, Save24 is Save24i
        None
        Accept
        Play
        Save24
    End Enum

    Private IsFilled As Boolean

    Public Sub New()
        MyBase.New()
        mIsBorder = False
    End Sub

    ''' <summary>
    ''' Runs from Paint, so a new StyleType takes effect at the next repaint rather than at
    ''' assignment; Empty and the designer styles change nothing and leave IsFilled false.
    ''' </summary>
    Private Sub Fill()
        If IsFilled Then Return

        Select Case StyleType
            Case StyleTypes.Empty
            Case StyleTypes.Microsoft
                IsFilled = True
                ' The back colour is lightened only while it is still the system default, so a
                ' colour chosen by the user survives the preset.
                If MyBase.BackColor = SystemColors.Control Then MyBase.BackColor = SystemColors.ControlLight
                Me.ColorTable = eButtonColor.Office2007WithBackground
                Me.Style = eDotNetBarStyle.Office2007
        End Select
    End Sub

    Private mIsBold As Boolean

    <Browsable(True), Category("Advanced")> _
    Public Property IsBold() As Boolean
        Get
            ' Reads true when either the stored flag or the current font is bold, so a bold font
            ' set elsewhere also counts.
            Return mIsBold OrElse MyBase.Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            mIsBold = Value
            ' The font is rebuilt through cc.Get.Font only when its boldness differs, so setting
            ' the same value keeps the existing Font object.
            If MyBase.Font.Bold <> Value Then MyBase.Font = cc.Get.Font(MyBase.Font, Value)
        End Set
    End Property

    Private mIsBorder As Boolean
    Private mBorderColor As Color

    <Browsable(True), Category("Advanced")> _
    Public Property IsBorder() As Boolean
        Get
            Return mIsBorder
        End Get
        Set(ByVal Value As Boolean)
            mIsBorder = Value
            MyBase.Invalidate()
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal value As Color)
            mBorderColor = value
            MyBase.Invalidate()
        End Set
    End Property

    Private mStyleType As StyleTypes

    <Browsable(True), Category("Advanced")> _
      Public Property StyleType() As StyleTypes
        Get
            Return mStyleType
        End Get
        Set(ByVal Value As StyleTypes)
            mStyleType = Value
            ' Clearing IsFilled lets Fill apply the new preset; StyleChanged below clears it the
            ' same way.
            IsFilled = False
            MyBase.Invalidate()
        End Set
    End Property

    Private Sub DCButtonX_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Fill()
        If IsBorder Then
            ' An unset border colour falls back to SystemColors.ControlDark.
            Dim Color As Color = BorderColor
            If Color.IsEmpty Then Color = SystemColors.ControlDark
            Using Pen As New Pen(Color, 1)
                Dim Rectangle As Rectangle = Me.ClientRectangle
                ' A 1-pixel pen draws the right and bottom edges at X+Width and Y+Height, so
                ' without the shrink they fall outside the client area; for a 75x23 button the
                ' frame runs from 0,0 to 74,22.
                Rectangle.Width -= 1
                Rectangle.Height -= 1
                e.Graphics.DrawRectangle(Pen, Rectangle)
            End Using
        End If
    End Sub

    Private Sub DCButtonX_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.StyleChanged
        IsFilled = False
    End Sub

    Private mImagePredefined As PredefinedImages

    <Browsable(True), Category("Advanced")> _
      Public Property ImagePredefined() As PredefinedImages
        Get
            Return mImagePredefined
        End Get
        Set(ByVal Value As PredefinedImages)
            ' The chosen value is stored even when the Image is left alone: Empty, None, Accept
            ' and Play match no case and keep the current image, and Save24 maps to the same
            ' resource as Save24i.
            mImagePredefined = Value
            Select Case Value
                Case PredefinedImages.Refresh24is : MyBase.Image = Global.My.Resources.Refresh24is
                Case PredefinedImages.Preview24i : MyBase.Image = Global.My.Resources.magnifying_glass24i
                Case PredefinedImages.Preview24is : MyBase.Image = Global.My.Resources.magnifying_glass24is
                Case PredefinedImages.Print24i : MyBase.Image = Global.My.Resources.printer24i
                Case PredefinedImages.Print24is : MyBase.Image = Global.My.Resources.printer24is
                Case PredefinedImages.Save24i, PredefinedImages.Save24 : MyBase.Image = Global.My.Resources.floppy_disk24i
                Case PredefinedImages.Save24is : MyBase.Image = Global.My.Resources.floppy_disk24si
                ' NoImage is the only value that removes the image.
                Case PredefinedImages.NoImage : MyBase.Image = Nothing
            End Select
        End Set
    End Property
End Class

Public Class FileDirSelector : Inherits DevComponents.DotNetBar.CrumbBar
    ''' <summary>
    ''' One crumb per folder, carrying the Data.Dir it stands for and taking its text and icon from
    ''' it.
    ''' </summary>
    Class DirItem : Inherits CrumbBarItem
        Public ReadOnly Dir As Data.Dir
        Public Sub New(ByVal Dir As Data.Dir)
            MyBase.New()
            Me.Dir = Dir
            Me.Text = Dir.Name
            MyBase.Image = Dir.IconImage
        End Sub
    End Class

    Dim OnSet As Boolean
    Private Dir As Data.Dir
    Private RootItem As DirItem

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Applies fixed background, border and height settings; it is a public call and is not made by
    ''' the constructor.
    ''' </summary>
    Public Sub Fill()
        Me.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.BackgroundStyle.BorderBottomWidth = 1
        Me.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.BackgroundStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.BackgroundStyle.BorderLeftWidth = 1
        Me.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.BackgroundStyle.BorderRightWidth = 1
        Me.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.BackgroundStyle.BorderTopWidth = 1
        Me.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ContainerControlProcessDialogKey = True
        Me.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.Height = 22
    End Sub

    Public Sub Clear()
        MyBase.Items.Clear()
        RootItem = Nothing
    End Sub
    ''' <summary>
    ''' Replaces the whole trail: only the root and its direct children are created here, and deeper
    ''' levels are added on selection; a Nothing folder leaves the bar empty.
    ''' </summary>
    Public Sub SetData(ByVal Dir As Data.Dir)
        Clear()
        Me.Dir = Dir
        If Dir Is Nothing Then Exit Sub
        RootItem = New FileDirSelector.DirItem(Dir)
        MyBase.Items.Add(RootItem)
        AddSubItems(RootItem)
        MyBase.SelectedItem = RootItem
    End Sub
    ''' <summary>
    ''' Empties the items and disposes the control, so it cannot be used afterwards.
    ''' </summary>
    Public Sub Quit()
        Clear()
        MyBase.Dispose()
    End Sub

    Public Property SelectedDir() As Data.Dir
        Get
            ' Returns Nothing when nothing is selected.
            Dim Item As FileDirSelector.DirItem = MyBase.SelectedItem
            If Item IsNot Nothing Then Return Item.Dir
            Return Nothing
        End Get
        Set(ByVal Value As Data.Dir)
            ' Clearing the selection covers both a Nothing value and a bar with no data loaded.
            If Value Is Nothing OrElse RootItem Is Nothing Then MyBase.SelectedItem = Nothing : Exit Property
            SelectDir(RootItem, Value)
        End Set
    End Property

    ''' <summary>
    ''' Searches depth-first from OfItem, comparing with the Data.Dir = operator, and selects the
    ''' first match. It reaches only items that are already loaded, since children appear lazily,
    ''' and it returns False when nothing matches, leaving the selection unchanged.
    ''' </summary>
    Private Function SelectDir(ByVal OfItem As DirItem, ByVal Dir As Data.Dir) As Boolean
        If OfItem.Dir = Dir Then
            MyBase.SelectedItem = OfItem
            Return True
        End If
        For Each Item As FileDirSelector.DirItem In OfItem.SubItems
            If Item.Dir = Dir Then
                MyBase.SelectedItem = Item
                Return True
            ElseIf Item.SubItems.Count > 0 Then
                If SelectDir(Item, Dir) Then Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds exactly one level: children of the new items stay empty until selected.
    ''' </summary>
    Private Sub AddSubItems(ByVal OfItem As DirItem)
        For Each ItemDir As Data.Dir In OfItem.Dir.Dirs
            Dim Item As New FileDirSelector.DirItem(ItemDir)
            OfItem.SubItems.Add(Item)
        Next
    End Sub
    Private Sub FileDirSelector_SelectedItemChanging(ByVal sender As Object, ByVal e As CrumbBarSelectionEventArgs) Handles Me.SelectedItemChanging
        Dim Item As FileDirSelector.DirItem = e.NewSelectedItem
        ' Expansion happens before the before-event is raised, so the children are added even when
        ' a handler then cancels the selection.
        If e.NewSelectedItem IsNot Nothing AndAlso e.NewSelectedItem.SubItems.Count = 0 Then
            If Item.Dir.HasDirs Then
                AddSubItems(Item)
            End If
        End If
        Dim Dir As Data.Dir = Nothing
        If Item IsNot Nothing Then Dir = Item.Dir
        ' The Dir sent is Nothing when the selection is being cleared.
        Dim Args As New Data.DirBeforeEventArgs(Dir)
        RaiseEvent BeforeSelectDir(Me, Args)
        ' A handler setting Cancel stops the crumb bar from changing its selection.
        If Args.Cancel Then e.Cancel = True
    End Sub

    Private Sub FileDirSelector_SelectedItemChanged(ByVal sender As Object, ByVal e As CrumbBarSelectionEventArgs) Handles Me.SelectedItemChanged
        Dim Item As FileDirSelector.DirItem = e.NewSelectedItem
        Dim Dir As Data.Dir = Nothing
        If Item IsNot Nothing Then Dir = Item.Dir
        ' Raised with the selected folder, or Nothing when the selection was cleared.
        RaiseEvent AfterSelectDir(Me, New Data.DirEventArgs(Dir))
    End Sub

    ''' <summary>
    ''' BeforeSelectDir may veto a change; AfterSelectDir reports the result of a change that went
    ''' through.
    ''' </summary>
    Public Event BeforeSelectDir(ByVal sender As Object, ByVal e As Data.DirBeforeEventArgs)
    Public Event AfterSelectDir(ByVal sender As Object, ByVal e As Data.DirEventArgs)

End Class

End Namespace
