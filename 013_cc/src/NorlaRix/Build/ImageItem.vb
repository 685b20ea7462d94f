' Holds one named picture at seven square sizes from 16 to 256 pixels and produces each size on
' demand. Each size has a cache field and a done flag. The first read of a size property fills the
' cache from the source image passed to a constructor, else from the source icon, else by scaling
' the largest size already stored, and later reads return the cache. Setting a size, directly or
' through FromImage or FromIcon, stores the value and marks it done, so it is never recomputed,
' even when it is Nothing. The indexers and NearImage map ImageSizes values onto these properties,
' and SizeOf and ImageSizeOf convert between the enum and pixel sizes.
Namespace NorlaRix.Build
Public Class ImageItem
    ''' <summary>
    ''' Source image and icon for lazily derived sizes; only constructors set them, so FromImage and
    ''' FromIcon leave them unchanged.
    ''' </summary>
    Private mImage As Image
    Private mIcon As Icon

    Public Name As String

    ''' <summary>
    ''' Each IsImageNNDone flag belongs to the mImageNN field next to it; once the flag is True, the
    ''' getter returns that field as it stands, even Nothing.
    ''' </summary>
    Private IsImage16Done As Boolean

    Private mImage16 As Image
    Private IsImage24Done As Boolean

    Private mImage24 As Image

    Private IsImage32Done As Boolean
    Private mImage32 As Image
    Private IsImage48Done As Boolean

    Private mImage48 As Image
    Private IsImage64Done As Boolean

    Private mImage64 As Image

    Private IsImage128Done As Boolean
    Private mImage128 As Image
    Private IsImage256Done As Boolean

    Private mImage256 As Image


    Public ImageFiles As ImageFiles
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Name As String, Image As Image)
        MyBase.New()
        Me.Name = Name
        Me.mImage = Image
    End Sub


    ''' <summary>
    ''' Every argument goes through the property setter, so a size passed as Nothing is marked done
    ''' and stays Nothing rather than being derived later; NearImage then falls back to a
    ''' neighbouring size.
    ''' </summary>
    Public Sub New(Name As String, Image16 As Image, Image24 As Image, Image32 As Image, Image48 As Image, Image64 As Image, Image128 As Image, Image256 As Image)
        MyBase.New()
        Me.Name = Name
        Me.Image16 = Image16
        Me.Image24 = Image24
        Me.Image32 = Image32
        Me.Image48 = Image48
        Me.Image64 = Image64
        Me.Image128 = Image128
        Me.Image256 = Image256
    End Sub

    ''' <summary>
    ''' Fills sizes in ascending order from the array: one image sets only Image16, three set 16, 24
    ''' and 32; entries beyond the seventh are ignored, and an empty array sets nothing, leaving
    ''' every size to lazy derivation.
    ''' </summary>
    Public Sub New(Name As String, ParamArray Images() As Image)
        MyBase.New()
        Me.Name = Name
        Dim i As Integer = Images.Length
        If i > 0 Then
            Image16 = Images(0)
            If i > 1 Then
                Image24 = Images(1)
                If i > 2 Then
                    Image32 = Images(2)
                    If i > 3 Then
                        Image48 = Images(3)
                        If i > 4 Then
                            Image64 = Images(4)
                            If i > 5 Then
                                Image128 = Images(5)
                                If i > 6 Then
                                    Image256 = Images(6)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub New(Icon As Icon)
        MyBase.New()
        Me.mIcon = Icon
    End Sub
    Public Sub New(Name As String, Icon As Icon)
        MyBase.New()
        Me.Name = Name
        Me.mIcon = Icon
    End Sub
    ''' <summary>
    ''' This overload sets no Name and does not keep the icon as a lazy source; it builds the sizes
    ''' at once through FromIcon.
    ''' </summary>
    Public Sub New(Icon As Icon, MaxSize As ImageSizes)
        FromIcon(Icon, MaxSize)
    End Sub

    ''' <summary>
    ''' Always sets 16 through 48; each larger size is made only while the source reaches it in
    ''' width or height. Example: a 100 x 80 image gives Image64 but not 128 or 256, which are left
    ''' for their getters to derive later.
    ''' </summary>
    Public Sub FromImage(Image As Image)
        Image16 = Graphic.Imaging.GetThumb(Image, 16)
        Image24 = Graphic.Imaging.GetThumb(Image, 24)
        Image32 = Graphic.Imaging.GetThumb(Image, 32)
        Image48 = Graphic.Imaging.GetThumb(Image, 48)
        If Image.Size.Width >= 64 OrElse Image.Size.Height >= 64 Then
            Image64 = Graphic.Imaging.GetThumb(Image, 64)
            If Image.Size.Width >= 128 OrElse Image.Size.Height >= 128 Then
                Image128 = Graphic.Imaging.GetThumb(Image, 128)
                If Image.Size.Width >= 256 OrElse Image.Size.Height >= 256 Then
                    Image256 = Graphic.Imaging.GetThumb(Image, 256)
                End If
            End If
        End If

    End Sub
    Public Property Image16 As Image
        Get
            ' The flag is set before the work, so a result of Nothing is cached as well and the
            ' sources are not consulted again; every size property below follows this pattern.
            If Not IsImage16Done Then
                IsImage16Done = True
                If mImage16 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage16 = Graphic.Imaging.GetThumb(mImage, 16)
                    ElseIf mIcon IsNot Nothing Then
                        mImage16 = ThumbFromIcon(mIcon, 16)
                    Else
                        ' Reached only when there is neither a source image nor an icon, i.e. the
                        ' sizes were given one by one; it scales the largest size already stored.
                        mImage16 = GetAnyImage(16)
                    End If
                End If
            End If
            Return mImage16
        End Get
        Set(value As Image)
            mImage16 = value
            IsImage16Done = True
        End Set
    End Property

    Public Property Image24 As Image
        Get
            If Not IsImage24Done Then
                IsImage24Done = True
                If mImage24 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage24 = Graphic.Imaging.GetThumb(mImage, 24)
                    ElseIf mIcon IsNot Nothing Then
                        mImage24 = ThumbFromIcon(mIcon, 24)
                    Else
                        mImage24 = GetAnyImage(24)
                    End If
                End If
            End If
            Return mImage24
        End Get
        Set(value As Image)
            mImage24 = value
            IsImage24Done = True
        End Set
    End Property

    Public Property Image32 As Image
        Get
            If Not IsImage32Done Then
                IsImage32Done = True
                If mImage32 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage32 = Graphic.Imaging.GetThumb(mImage, 32)
                    ElseIf mIcon IsNot Nothing Then
                        mImage32 = ThumbFromIcon(mIcon, 32)
                    Else
                        mImage32 = GetAnyImage(32)
                    End If
                End If
            End If
            Return mImage32
        End Get
        Set(value As Image)
            mImage32 = value
            IsImage32Done = True
        End Set
    End Property

    Public Property Image48 As Image
        Get
            If Not IsImage48Done Then
                IsImage48Done = True
                If mImage48 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage48 = Graphic.Imaging.GetThumb(mImage, 48)
                    ElseIf mIcon IsNot Nothing Then
                        mImage48 = ThumbFromIcon(mIcon, 48)
                    Else
                        mImage48 = GetAnyImage(48)
                    End If
                End If
            End If
            Return mImage48
        End Get
        Set(value As Image)
            mImage48 = value
            IsImage48Done = True
        End Set
    End Property

    Public Property Image64 As Image
        Get
            If Not IsImage64Done Then
                IsImage64Done = True
                If mImage64 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage64 = Graphic.Imaging.GetThumb(mImage, 64)
                    ElseIf mIcon IsNot Nothing Then
                        mImage64 = ThumbFromIcon(mIcon, 64)
                    Else
                        mImage64 = GetAnyImage(64)
                    End If
                End If
            End If
            Return mImage64
        End Get
        Set(value As Image)
            mImage64 = value
            IsImage64Done = True
        End Set
    End Property

    Public Property Image128 As Image
        Get
            If Not IsImage128Done Then
                IsImage128Done = True
                If mImage128 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage128 = Graphic.Imaging.GetThumb(mImage, 128)
                    ElseIf mIcon IsNot Nothing Then
                        mImage128 = ThumbFromIcon(mIcon, 128)
                    Else
                        mImage128 = GetAnyImage(128)
                    End If
                End If
            End If
            Return mImage128
        End Get
        Set(value As Image)
            mImage128 = value
            IsImage128Done = True
        End Set
    End Property

    ''' <summary>
    ''' This getter runs GetThumb(mImage, 256) whatever the source's dimensions, whereas FromImage
    ''' skips 256 when the source is smaller than 256 in both directions.
    ''' </summary>
    Public Property Image256 As Image
        Get
            If Not IsImage256Done Then
                IsImage256Done = True
                If mImage256 Is Nothing Then
                    If mImage IsNot Nothing Then
                        mImage256 = Graphic.Imaging.GetThumb(mImage, 256)
                    ElseIf mIcon IsNot Nothing Then
                        mImage256 = ThumbFromIcon(mIcon, 256)
                    Else
                        mImage256 = GetAnyImage(256)
                    End If
                End If
            End If
            Return mImage256
        End Get
        Set(value As Image)
            mImage256 = value
            IsImage256Done = True
        End Set
    End Property
    ''' <summary>
    ''' Reads the fields, not the properties, so it never triggers lazy derivation of other sizes
    ''' and cannot call back into a getter. It searches from 256 downward, so the largest stored
    ''' size is the one scaled. Example: with only 32 and 128 set, a request for 48 scales the 128
    ''' image. Returns Nothing when no size is stored.
    ''' </summary>
    Private Function GetAnyImage(Size As Integer) As Image
        If mImage256 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage256, Size)
        ElseIf mImage128 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage128, Size)
        ElseIf mImage64 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage64, Size)
        ElseIf mImage48 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage48, Size)
        ElseIf mImage32 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage32, Size)
        ElseIf mImage24 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage24, Size)
        ElseIf mImage16 IsNot Nothing Then
            Return Graphic.Imaging.GetThumb(mImage16, Size)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Only the width picks the size: a 32 x 48 Size reads Image32, and a width outside the list
    ''' goes on as ImageSizeOf's zero value.
    ''' </summary>
    Default Public ReadOnly Property Image(Size As Size) As Image
        Get
            Dim isize As ImageSizes = ImageSizeOf(Size)
            Return Image(isize)
        End Get
    End Property
    Default Public ReadOnly Property Image(ImageSize As ImageSizes) As Image
        Get
            Select Case ImageSize
                Case ImageSizes.x16
                    Return Image16
                Case ImageSizes.x24
                    Return Image24
                Case ImageSizes.x32
                    Return Image32
                Case ImageSizes.x48
                    Return Image48
                Case ImageSizes.x64
                    Return Image64
                Case ImageSizes.x128
                    Return Image128
                Case ImageSizes.x256
                    Return Image256
                ' Values outside the seven members give Nothing.
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Tries the exact size first, then steps the ImageSizes value outward, one larger before one
    ''' smaller at each distance. Example: with consecutive members, a missing x48 tries x64, x32,
    ''' x128, x24 and so on. Each probe goes through a size property, so it may derive and cache
    ''' that size. Returns Nothing when every size is empty.
    ''' </summary>
    Public ReadOnly Property NearImage(ImageSize As ImageSizes) As Image
        Get
            Dim ret As Image = Image(ImageSize)
            If ret Is Nothing Then
                ' The loop runs once per ImageSizes member, which is enough to reach either end
                ' from any start.
                For f As Short = 1 To Cln.Enum.To(Of ImageSizes)().Length
                    Dim i As ImageSizes = ImageSize + f
                    If i <= ImageSizes.x256 Then
                        ret = Image(i)
                        If ret IsNot Nothing Then Return ret
                    End If
                    i = ImageSize - f
                    If i >= ImageSizes.x16 Then
                        ret = Image(i)
                        If ret IsNot Nothing Then Return ret
                    End If
                Next
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Uses x128 as the maximum, so Image256 is not filled from the icon.
    ''' </summary>
    Public Sub FromIcon(Value As Icon)
        FromIcon(Value, ImageSizes.x128)
    End Sub

    ''' <summary>
    ''' Sizes up to 48 depend only on MaxSize; 64 and above also need the icon's width to exceed the
    ''' previous size. Example: a 48-pixel icon with MaxSize x128 sets 16 through 48 and leaves 64
    ''' and 128 unset. A MaxSize below x24 sets only Image16.
    ''' </summary>
    Public Sub FromIcon(Value As Icon, MaxSize As ImageSizes)
        Image16 = ThumbFromIcon(Value, 16)
        If MaxSize >= ImageSizes.x24 Then
            Image24 = ThumbFromIcon(Value, 24)
            If MaxSize >= ImageSizes.x32 Then
                Image32 = ThumbFromIcon(Value, 32)
                If MaxSize >= ImageSizes.x48 Then
                    Image48 = ThumbFromIcon(Value, 48)
                    If MaxSize > ImageSizes.x48 AndAlso Value.Size.Width > 48 Then
                        Image64 = ThumbFromIcon(Value, 64)
                        If MaxSize > ImageSizes.x64 AndAlso Value.Size.Width > 64 Then
                            Image128 = ThumbFromIcon(Value, 128)
                            If MaxSize > ImageSizes.x128 AndAlso Value.Size.Width > 128 Then
                                Image256 = ThumbFromIcon(Value, 256)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The bitmap from ToBitmap is disposed when the Using block ends, so only GetThumb's result
    ''' outlives the call.
    ''' </summary>
    Private Shared Function ThumbFromIcon(Icon As Icon, Size As Integer) As Image
        Using bmp As Image = Icon.ToBitmap
            Return Graphic.Imaging.GetThumb(bmp, Size)
        End Using
    End Function

    ''' <summary>
    ''' Reads each size through its property, so checking emptiness derives and caches every size
    ''' the sources allow; it returns False as soon as any size yields an image.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            If Image16 IsNot Nothing Then Return False
            If Image24 IsNot Nothing Then Return False
            If Image32 IsNot Nothing Then Return False
            If Image48 IsNot Nothing Then Return False
            If Image64 IsNot Nothing Then Return False
            If Image128 IsNot Nothing Then Return False
            If Image256 IsNot Nothing Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' For a value outside the seven members no case matches, and the function returns an empty
    ''' Size (0, 0).
    ''' </summary>
    Public Shared Function SizeOf(ImageSize As ImageSizes) As Size
        Select Case ImageSize
            Case ImageSizes.x16
                Return New Size(16, 16)
            Case ImageSizes.x24
                Return New Size(24, 24)
            Case ImageSizes.x32
                Return New Size(32, 32)
            Case ImageSizes.x48
                Return New Size(48, 48)
            Case ImageSizes.x64
                Return New Size(64, 64)
            Case ImageSizes.x128
                Return New Size(128, 128)
            Case ImageSizes.x256
                Return New Size(256, 256)
        End Select

    End Function

    ''' <summary>
    ''' Matches the width only; any other width, such as 20, falls through and returns the zero
    ''' value of ImageSizes.
    ''' </summary>
    Public Shared Function ImageSizeOf(Size As Size) As ImageSizes
        Select Case Size.Width
            Case 16
                Return ImageSizes.x16
            Case 24
                Return ImageSizes.x24
            Case 32
                Return ImageSizes.x32
            Case 48
                Return ImageSizes.x48
            Case 64
                Return ImageSizes.x64
            Case 128
                Return ImageSizes.x128
            Case 256
                Return ImageSizes.x256
        End Select
    End Function

End Class
End Namespace
