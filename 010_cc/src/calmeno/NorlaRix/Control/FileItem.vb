' Wraps one File and its thumbnail in a DotNetBar ribbon button that belongs to a FileItems
' collection, whose FileItemsList supplies the display settings. The constructor fixes the button
' style and then calls SetButtonProps, which derives the caption, displayed image, description and
' tooltip from File and ItemImage. SubstituteFile reruns it after swapping in another file.
' SetSizingImage and OrigImage keep the first image aside while temporary sizing images replace
' ItemImage.
Imports System.Drawing
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Graphic
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control
Public Class FileItem
    Inherits ButtonItem
    Public ParentItems As FileItems
    Public ItemImage As Image
    Public File As File
    Friend mOrigImage As Image
    Friend CompressionValue As RangeValue
    Friend SizeValue As RangeValue
    '--------------------------------------------------------
    Public Sub New(ByVal ParentItems As FileItems, ByVal File As File, ByVal ItemImage As Image)
        Me.ParentItems = ParentItems
        Me.File = File
        Me.ItemImage = ItemImage
        RibbonWordWrap = True
        Style = eDotNetBarStyle.StyleManagerControlled
        ImagePaddingHorizontal = 8
        ImagePaddingVertical = 4
        ImagePosition = eImagePosition.Top
        ' Buttons sharing the "Images" option group act as one choice, so checking one unchecks
        ' the others.
        OptionGroup = "Images"
        Call SetButtonProps()
    End Sub
    '--------------------------------------------------------
    Public Sub Clear()
        ItemImage = Nothing
        mOrigImage = Nothing
        File = Nothing
        SizeValue = Nothing
        CompressionValue = Nothing
    End Sub
    '--------------------------------------------------------
    Friend ReadOnly Property OrigImage As Image
        Get
            If mOrigImage Is Nothing Then
                Return ItemImage
            Else
                Return mOrigImage
            End If
        End Get
    End Property
    '--------------------------------------------------------
    Friend ReadOnly Property OrigSize() As Size
        Get
            ' An unassigned Size stays 0x0, so callers get that when neither image exists.
            Dim sz As Size
            If OrigImage IsNot Nothing Then
                sz = OrigImage.Size
            End If
            Return sz
        End Get
    End Property
    '--------------------------------------------------------
    Friend Sub SetSizingImage(ByVal Image As Image)
        ' Only the first call saves the original, so repeated resizing never overwrites it with an
        ' earlier sizing image.
        If mOrigImage Is Nothing Then
            mOrigImage = ItemImage
        End If
        ItemImage = Image
    End Sub
    '--------------------------------------------------------
    Friend Sub SetButtonProps()
        If File Is Nothing Then Exit Sub
        ' With text shown, an image of known width gets a caption such as "640x480"; otherwise
        ' ShortedFileName cuts the name to 20 characters.
        If ParentItems.FileItemsList.IsShowText Then
            If File.IsImage AndAlso File.ImageSize.Width > 0 Then
                Text = File.ImageSize.Width & "x" & File.ImageSize.Height
            Else
                Text = File.ShortedFileName(20)
            End If
        Else
            Text = String.Empty
        End If
        ' Without a thumbnail a stock empty-document icon stands in; otherwise the thumbnail is
        ' centered into the list's MaxImageSize.
        If ItemImage Is Nothing Then
            Image = Global.My.Resources.DocEmpty48
        Else
            Dim sz As Size = ParentItems.FileItemsList.MaxImageSize
            If ItemImage.Height > sz.Height OrElse ItemImage.Width > sz.Width Then
                Image = Imaging.CenterImage(ItemImage, sz)
            Else
                Image = Imaging.CenterImage(ItemImage, sz)
            End If
        End If
        Description = File.LongName
        Tooltip = File.Name
    End Sub
    '--------------------------------------------------------
    Public Sub SubstituteFile(ByVal NewFile As File)
        File = NewFile
        ' NewFile must not be Nothing, since its Image is read here.
        ItemImage = NewFile.Image
        Call SetButtonProps()
    End Sub
End Class
End Namespace
