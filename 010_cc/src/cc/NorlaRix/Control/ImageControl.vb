Imports System.ComponentModel
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Control
''' <summary>
''' Labelled image editor: an ImageField shows the selected image, a FileItemsList the image tiles
''' (not with IsSingleImage), an ImageControlSizingEditor sets the JPEG quality (with
''' IsImageSizing). ControlValue takes and gives the image, the files and the selected file.
''' </summary>
<DefaultEvent("AfterValueChange")> _
Public Class ImageControl
    Inherits UserControl
    Implements IChangeableControl

    Public ReadOnly Label As New LabelField
    Public WithEvents ImageField As New ImageField
    Public WithEvents FileItemsList As New FileItemsList
    Public WithEvents SizingEditor As New ImageControlSizingEditor
    Private OnSet As Boolean

    Public Sub New()
        Label.Text = "Image"
        Label.Dock = DockStyle.Top
        Label.Height = 18
        ImageField.Dock = DockStyle.Fill
        FileItemsList.Dock = DockStyle.Bottom
        SizingEditor.Dock = DockStyle.Bottom
        SizingEditor.Height = 24
        SizingEditor.Visible = False
        Controls.Add(ImageField)
        Controls.Add(SizingEditor)
        Controls.Add(FileItemsList)
        Controls.Add(Label)
        Size = New Size(300, 240)
        IsSingleImage = True
    End Sub

    Public Sub Fill()
        SizingEditor.Fill()
        ImageField.Fill()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ControlValue() As ImageControlValue
        Get
            Dim V As New ImageControlValue
            V.Image = ImageField.Image
            V.Files = New Data.Files
            FileItemsList.FileItems.AddFilesTo(V.Files)
            If FileItemsList.SelectedItem IsNot Nothing Then V.SelectedFile = FileItemsList.SelectedItem.File
            V.Tag = mTag
            Return V
        End Get
        Set(ByVal value As ImageControlValue)
            OnSet = True
            FileItemsList.ClearItems()
            ImageField.Image = Nothing
            mTag = Nothing
            If value IsNot Nothing Then
                mTag = value.Tag
                If value.Files IsNot Nothing Then
                    For Each F As File In value.Files
                        FileItemsList.AddFile(F, F.Image)
                    Next
                End If
                If value.SelectedFile IsNot Nothing AndAlso FileItemsList.FileItems.Contains(value.SelectedFile) Then
                    FileItemsList.SelectItem(FileItemsList.FileItems(value.SelectedFile))
                End If
                If value.Image IsNot Nothing Then ImageField.Image = value.Image
            End If
            OnSet = False
            RaiseEvent AfterValueChange(Me, EventArgs.Empty)
        End Set
    End Property
    Private mTag As Object

#Region "Settings"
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

    ''' <summary>Only stored: the caption stands above the image.</summary>
    <Browsable(True), Category("Advanced")> Public Property LabelWidth() As Integer
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property MaxFieldWidth() As Integer

    <Browsable(True), Category("Advanced")> _
    Public Property IsReadOnly() As Boolean
        Get
            Return ImageField.IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            ImageField.IsReadOnly = value
            SizingEditor.Enabled = Not value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsSingleImage() As Boolean
        Get
            Return Not FileItemsList.Visible
        End Get
        Set(ByVal value As Boolean)
            FileItemsList.Visible = Not value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsImageSizing() As Boolean
        Get
            Return SizingEditor.Visible
        End Get
        Set(ByVal value As Boolean)
            SizingEditor.Visible = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsZoom() As Boolean
        Get
            Return ImageField.IsZoom
        End Get
        Set(ByVal value As Boolean)
            ImageField.IsZoom = value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property ThumbnailSize() As Integer
        Get
            Return FileItemsList.MaxImageSize.Width
        End Get
        Set(ByVal value As Integer)
            FileItemsList.MaxImageSize = New Size(value, value)
            FileItemsList.Height = value + 40
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property ButtonImageStyle() As ImageField.ButtonImageStyles
        Get
            Return ImageField.ButtonImageStyle
        End Get
        Set(ByVal value As ImageField.ButtonImageStyles)
            ImageField.ButtonImageStyle = value
        End Set
    End Property

    ''' <summary>A file chosen in the dialog marks the control changed only when this is set.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsSetChangedOnFileSelect() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsAnnotations() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsAutoSelect() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsEnableDragDrop() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsIncludePdf() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsToolbarRight() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property IsTouchMode() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property ImageFiles() As Data.Files
#End Region

    Private Sub ImageField_AfterFileSelect(ByVal sender As Object, ByVal e As FileEventArgs) Handles ImageField.AfterFileSelect
        If Not IsSingleImage Then FileItemsList.SelectItem(FileItemsList.AddFile(e.File, ImageField.Image))
        SizingEditor.Clear()
        If IsSetChangedOnFileSelect Then DoChange(True)
        RaiseEvent AfterValueChange(Me, EventArgs.Empty)
    End Sub

    Private Sub ImageField_AfterImageChange(ByVal sender As Object, ByVal e As EventArgs) Handles ImageField.AfterImageChange
        If OnSet Then Exit Sub
        If ImageField.Image Is Nothing AndAlso FileItemsList.SelectedItem IsNot Nothing Then FileItemsList.RemoveItem(FileItemsList.SelectedItem)
        DoChange(True)
        RaiseEvent AfterValueChange(Me, EventArgs.Empty)
    End Sub

    Private Sub FileItemsList_AfterSelect(ByVal sender As Object, ByVal e As FileItemEventArgs) Handles FileItemsList.AfterSelect
        OnSet = True
        ImageField.Image = e.FileItem.ItemImage
        OnSet = False
    End Sub

    ''' <summary>
    ''' The slider's quality (0..100) recompresses the original image as JPEG; the tile keeps the
    ''' original so a later quality starts from it again.
    ''' </summary>
    Private Sub SizingEditor_AfterValueChange(ByVal sender As Object, ByVal e As EventArgs) Handles SizingEditor.AfterValueChange
        Dim Orig As Image = ImageField.OrigImage
        If Orig Is Nothing Then Exit Sub
        Dim Jpg As File = Graphic.Imaging.GetJpgFile(New Bitmap(Orig), Math.Max(SizingEditor.CompressionFactor, 1))
        Dim Sized As Image = New Bitmap(Jpg.FileInfo.FullName)
        SizingEditor.SetResizingText(Sized.Size, Jpg.LengthText)
        ImageField.SetSizingImage(Sized)
        If FileItemsList.SelectedItem IsNot Nothing Then FileItemsList.SelectedItem.SetSizingImage(Sized)
        DoChange(True)
        RaiseEvent AfterValueChange(Me, EventArgs.Empty)
    End Sub

#Region "IChangeableControl"
    Public Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Implements IChangeableControl.AfterChange
    Public Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs) Implements IChangeableControl.AfterValueChange
    Private Sub DoChange(ByVal Value As Boolean)
        If OnSet Then Exit Sub
        If mIsChanged <> Value Then
            mIsChanged = Value
            DoAfterChange()
        End If
    End Sub
    Private mIsChanged As Boolean
    <Browsable(False)> _
    Public ReadOnly Property IsChanged() As Boolean Implements IChangeableControl.IsChanged
        Get
            Return mIsChanged
        End Get
    End Property
    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
        RaiseEvent AfterChange(Me, New ChangeEventArgs(IsChanged))
    End Sub
    Public Sub SetSaved() Implements IChangeableControl.SetSaved
        DoChange(False)
    End Sub
#End Region
End Class

''' <summary>
''' One image with a tool bar: open an image file, remove the image. IsZoom fits the image into
''' the view, otherwise it is shown centred at its size.
''' </summary>
Public Class ImageField
    Inherits UserControl

    Public Enum ButtonImageStyles
        Size16i
        Size24i
        Size32i
    End Enum

    Public ReadOnly ToolBar As New FlowLayoutPanel
    Public WithEvents bOpen As New DevComponents.DotNetBar.ButtonX
    Public WithEvents bRemove As New DevComponents.DotNetBar.ButtonX
    Public ReadOnly PictureBox As New PictureBox
    Private mOrigImage As Image

    Public Sub New()
        PictureBox.Dock = DockStyle.Fill
        PictureBox.SizeMode = PictureBoxSizeMode.CenterImage
        PictureBox.BackColor = SystemColors.Window
        ToolBar.Dock = DockStyle.Top
        ToolBar.AutoSize = True
        bOpen.Image = Global.My.Resources.Resources.add32si
        bRemove.Image = Global.My.Resources.Resources.delete32si
        ToolBar.Controls.Add(bOpen)
        ToolBar.Controls.Add(bRemove)
        Controls.Add(PictureBox)
        Controls.Add(ToolBar)
        ButtonImageStyle = ButtonImageStyles.Size24i
    End Sub

    Public Sub Fill()
        bOpen.Tooltip = cc.To.Language("Bild auswählen", "Seleziona immagine", "Select image")
        bRemove.Tooltip = cc.My.Texts.Remove
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Image() As Image
        Get
            Return PictureBox.Image
        End Get
        Set(ByVal value As Image)
            mOrigImage = Nothing
            PictureBox.Image = value
            bRemove.Enabled = value IsNot Nothing AndAlso Not IsReadOnly
            RaiseEvent AfterImageChange(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>The image before any sizing.</summary>
    Friend ReadOnly Property OrigImage() As Image
        Get
            If mOrigImage Is Nothing Then Return Image
            Return mOrigImage
        End Get
    End Property

    Friend Sub SetSizingImage(ByVal Image As Image)
        If mOrigImage Is Nothing Then mOrigImage = PictureBox.Image
        PictureBox.Image = Image
    End Sub

    Private mIsReadOnly As Boolean
    <Browsable(True), Category("Advanced")> _
    Public Property IsReadOnly() As Boolean
        Get
            Return mIsReadOnly
        End Get
        Set(ByVal value As Boolean)
            mIsReadOnly = value
            ToolBar.Visible = Not value
        End Set
    End Property

    <Browsable(True), Category("Advanced")> _
    Public Property IsZoom() As Boolean
        Get
            Return PictureBox.SizeMode = PictureBoxSizeMode.Zoom
        End Get
        Set(ByVal value As Boolean)
            PictureBox.SizeMode = If(value, PictureBoxSizeMode.Zoom, PictureBoxSizeMode.CenterImage)
        End Set
    End Property

    Private mButtonImageStyle As ButtonImageStyles
    <Browsable(True), Category("Advanced")> _
    Public Property ButtonImageStyle() As ButtonImageStyles
        Get
            Return mButtonImageStyle
        End Get
        Set(ByVal value As ButtonImageStyles)
            mButtonImageStyle = value
            Dim Side As Integer = Choose(value + 1, 16, 24, 32) + 8
            bOpen.Size = New Size(Side, Side)
            bRemove.Size = New Size(Side, Side)
        End Set
    End Property

    ''' <summary>Opens an image file into the view.</summary>
    Public Sub SelectFile()
        Dim F As File = Data.File.OpenFile(cc.My.LayoutMaster.DefaultDirValue(Name), String.Empty, String.Empty, "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif;*.tif")
        If F Is Nothing Then Exit Sub
        Image = F.Image
        RaiseEvent AfterFileSelect(Me, New FileEventArgs(F))
    End Sub

    Private Sub bOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bOpen.Click
        SelectFile()
    End Sub

    Private Sub bRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bRemove.Click
        Image = Nothing
    End Sub

    Public Event AfterImageChange(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AfterFileSelect(ByVal sender As Object, ByVal e As FileEventArgs)
End Class

''' <summary>
''' The tiles of the images (FileItem), one of them selected. MaxImageSize is the thumbnail box;
''' IsShowText shows each tile's size or name under it.
''' </summary>
Public Class FileItemsList
    Inherits DevComponents.DotNetBar.ItemPanel

    Public ReadOnly FileItems As FileItems
    Public Property IsShowText() As Boolean = True
    Public Property MaxImageSize() As Size = New Size(84, 84)
    Private mSelectedItem As FileItem

    Public Sub New()
        FileItems = New FileItems(Me)
        Height = 124
    End Sub

    Public ReadOnly Property SelectedItem() As FileItem
        Get
            Return mSelectedItem
        End Get
    End Property

    Public Function AddFile(ByVal File As File, ByVal Image As Image) As FileItem
        Dim Item As New FileItem(FileItems, File, Image)
        FileItems.Add(Item)
        Items.Add(Item)
        Return Item
    End Function

    Public Sub RemoveItem(ByVal Item As FileItem)
        Items.Remove(Item)
        FileItems.Remove(Item)
        If mSelectedItem Is Item Then mSelectedItem = Nothing
        Item.Clear()
    End Sub

    Public Sub ClearItems()
        Items.Clear()
        FileItems.Quit()
        mSelectedItem = Nothing
    End Sub

    Public Sub SelectItem(ByVal Item As FileItem)
        mSelectedItem = Item
        For Each I As FileItem In FileItems
            I.Checked = I Is Item
        Next
        If Item IsNot Nothing Then RaiseEvent AfterSelect(Me, New FileItemEventArgs(Item))
    End Sub

    Private Sub FileItemsList_ItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ItemClick
        If TypeOf sender Is FileItem Then SelectItem(DirectCast(sender, FileItem))
    End Sub

    Public Event AfterSelect(ByVal sender As Object, ByVal e As FileItemEventArgs)
End Class
End Namespace
