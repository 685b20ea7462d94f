' Helpers that turn icons into bitmaps while keeping per-pixel alpha, and scale images into
' thumbnails bounded by a pixel size. They also centre images on fixed-size canvases, save,
' convert and serialise images through the File and TempFile types, map GDI+ ImageFormat values to
' and from the local ImageFormats enum, capture a control from the screen and make solid-colour
' bitmaps. GetThumb and CenterImage call each other: CenterImage shrinks oversized input through
' GetThumb, and GetThumb pads through CenterImage only when IsSquare is True. Most methods hand
' back new images the caller owns. GetJpgFile and GetImageClone also dispose the image passed to
' them.
Imports System.IO
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Numeric
Imports File = cc.NorlaRix.Data.File
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms


Namespace NorlaRix.Graphic
Public Class Imaging


    ''' <summary>
    ''' Mirrors the Win32 ICONINFO layout that GetIconInfo fills ByRef, so the field order and types
    ''' must stay as they are. hbmMask and hbmColor are bitmap handles the caller has to free with
    ''' DeleteObject.
    ''' </summary>
    Private Structure ICONINFO
        Public fIcon As Boolean
        Public xHotspot As Integer
        Public yHotspot As Integer
        Public hbmMask As IntPtr
        Public hbmColor As IntPtr
    End Structure

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean

    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetIconInfo(ByVal hIcon As IntPtr, ByRef piconinfo As ICONINFO) As Boolean

    End Function

    ''' <summary>
    ''' The icon's colour bitmap is read straight from its handle. It is kept only when at least one
    ''' pixel is semi-transparent; otherwise the result comes from Icon.ToBitmap.
    ''' </summary>
    Public Shared Function IconToAlphaBitmap(ByVal Icon As Icon) As Bitmap
        Dim ii As New ICONINFO

        ' Fills ii with handles to copies of the icon's mask and colour bitmaps. The caller owns
        ' these copies.
        GetIconInfo(Icon.Handle, ii)

        ' FromHbitmap copies the GDI bitmap into a managed Bitmap, which is why both handles can
        ' be deleted right after.
        Dim bmp As Bitmap = Bitmap.FromHbitmap(ii.hbmColor)
        DeleteObject(ii.hbmColor)
        DeleteObject(ii.hbmMask)

        ' Below 32 bits per pixel there is no alpha byte to recover, so the icon's own conversion
        ' is used.
        If Image.GetPixelFormatSize(bmp.PixelFormat) < 32 Then
            bmp.Dispose()
            Return Icon.ToBitmap()
        End If


        Dim bmData As BitmapData
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)

        bmData = bmp.LockBits(rect, ImageLockMode.[ReadOnly], bmp.PixelFormat)

        ' Wraps the locked pixel buffer as Format32bppArgb without copying it, so the fourth byte
        ' of each pixel is read as alpha. dstBitmap shares bmp's memory and must be copied before
        ' UnlockBits at the end.
        Dim dstBitmap As New Bitmap(bmData.Width, bmData.Height, bmData.Stride, PixelFormat.Format32bppArgb, bmData.Scan0)

        Dim i As Integer
        Dim j As Integer

        Dim hasAlpha As Boolean
        Dim pixelColor As Color
        hasAlpha = False
        ' Stops at the first pixel whose alpha is strictly between 0 and 255. For example, a pixel
        ' value of &H80FF0000 gives A = 128 and sets hasAlpha. Alpha values of only 0 and 255 fall
        ' through to Icon.ToBitmap.
        For i = 0 To bmData.Height - 1
            For j = 0 To bmData.Width - 1
                ' The offset is Stride times row plus 4 times column. This relies on the 32-bit
                ' check above guaranteeing 4 bytes per pixel.
                pixelColor = Color.FromArgb(Marshal.ReadInt32(bmData.Scan0, (bmData.Stride * i) + (4 * j)))
                If pixelColor.A > 0 And pixelColor.A < 255 Then

                    hasAlpha = True
                    ' Leaves only the column loop; the check below then leaves the row loop.
                    Exit For

                End If

            Next

            If hasAlpha Then
                Exit For
            End If

        Next

        Dim Result As Bitmap
        If hasAlpha Then
            ' Copies the pixels into memory the new Bitmap owns, since dstBitmap points into bmp's
            ' buffer, which is released below.
            Result = New Bitmap(dstBitmap)
        Else
            Using IconBitmap As Bitmap = Icon.ToBitmap
                Result = New Bitmap(IconBitmap)
            End Using
        End If
        dstBitmap.Dispose()

        bmp.UnlockBits(bmData)
        bmp.Dispose()

        Return Result
    End Function

    ''' <summary>
    ''' Saves the icon in ICO form and walks its 16-byte directory entries, which follow the 6-byte
    ''' header. It decodes the first entry with width byte 0, height byte 0 and 32 bits per pixel,
    ''' which the ICO format uses for 256 by 256. Icons without such an entry return Nothing, even
    ''' when they hold smaller images.
    ''' </summary>
    Public Shared Function IconToAlphaBitmap(ByVal icon As Icon, ByVal Size As Integer) As Bitmap

        Dim iconBitmap As Bitmap = Nothing

        Try
            'Save the icon to a memory stream
            'so we can get at the individual images
            'contained in it
            Dim iconStream As Byte()
            Dim iconWriter As BinaryWriter

            iconStream = Nothing
            Using ms As New MemoryStream()
                icon.Save(ms)
                iconStream = ms.ToArray()
            End Using

            'Read how many icon images there are
            '(use BitConverter to convert bytes
            'into the various datatypes)
            Dim numIcons As Integer
            ' The image count is the Int16 at offset 4 of the ICO header.
            numIcons = BitConverter.ToInt16(iconStream, 4)

            'Read the width and height of the first icon
            'First byte = Width
            'Second byte = Height
            'Byte 6 = Number of colours (0 if encoded using >8bits)
            '(bytes 7-14 not needed)
            'Bytes 15-16 = Bit Count (8,16,24,32 bit encoded images)

            'PERFORM THE LOOP HERE FOR EACH IMAGE IN THE ICON STREAM
            For i As Integer = 0 To numIcons - 1

                Dim width As Integer
                ' Entry i starts at 6 + 16 * i. For i = 1, width is byte 22, height is byte 23,
                ' bit count is at 28, data length at 30 and data offset at 34.
                width = iconStream(6 + (16 * i))
                Dim height As Integer
                height = iconStream(7 + (16 * i))
                Dim bitCount As Integer
                bitCount = BitConverter.ToInt16(iconStream, 12 + (16 * i))

                'We want the largest image possible bitwise (e.g. 32bit)
                If width = 0 AndAlso height = 0 AndAlso bitCount = 32 Then
                    'Identify the length and start byte for this image
                    Dim imgLength As Integer
                    imgLength = BitConverter.ToInt32(iconStream, 14 + (16 * i))
                    Dim imgStart As Integer
                    imgStart = BitConverter.ToInt32(iconStream, 18 + (16 * i))

                    'Read image data from stream and write into
                    'a new memory stream as a bitmap file
                    Dim ms As New MemoryStream()
                    ' ms is left open because a Bitmap built from a stream needs that stream for
                    ' as long as the Bitmap lives.
                    iconWriter = New BinaryWriter(ms)
                    iconWriter.Write(iconStream, imgStart, imgLength)

                    'Reset memory stream position to start
                    ms.Seek(0, SeekOrigin.Begin)

                    'Create bitmap from memory stream
                    iconBitmap = New Bitmap(ms)

                    'Bitmap will now be set to the largest
                    'and best quality transparent icon
                    'and can be used as required...
                    Exit For
                End If
            Next

        Catch
            ' Any failure while reading the entries or decoding the image data gives Nothing.
            Return Nothing
        End Try

        'If specifying an icon larger than 48px (e.g. 128x128px)
        'graphics quality goes AWOL!
        If iconBitmap IsNot Nothing Then
            ' Only the width is compared, since the accepted entry is square. Any other Size gets
            ' a resampled Size by Size copy.
            If iconBitmap.Size.Width <> Size Then
                Return New Bitmap(iconBitmap, Size, Size)
            Else
                Return iconBitmap
            End If
        Else
            Return Nothing
        End If

    End Function


    ''' <summary>
    ''' Uses the larger of the two sides as the bound. For example, a Size of 200 by 100 becomes a
    ''' bound of 200.
    ''' </summary>
    Public Shared Function GetThumb(ByVal Image As Image, ByVal Size As Size) As Image
        Dim MaxSize As Integer = Size.Width
        If Size.Height > MaxSize Then MaxSize = Size.Height
        Return GetThumb(Image, MaxSize)
    End Function

    Public Shared Function GetThumb(ByVal OfFile As File, ByVal MaxSize As Integer) As Image
        Return GetThumb(OfFile, MaxSize, False)
    End Function

    ''' <summary>
    ''' The file's image is disposed at End Using. Result stays valid because GetThumb works on a
    ''' clone.
    ''' </summary>
    Public Shared Function GetThumb(ByVal OfFile As File, ByVal Size As Integer, ByVal IsSquare As Boolean) As Image
        Dim Result As Image
        Using Source As Image = Image.FromFile(OfFile.LongName)
            Result = GetThumb(Source, Size)
        End Using
        If IsSquare Then
            Result = CenterImage(Result, New Size(Size, Size))
        End If
        Return Result
    End Function


    Public Shared Function GetThumb(ByVal OfImage As Image, ByVal MaxSize As Integer) As Image
        Return GetThumb(OfImage, MaxSize, False)
    End Function
    ''' <summary>
    ''' Scales so that the longer side equals Size, keeping the aspect ratio. Images already within
    ''' Size on both sides are returned unscaled. Either way the caller gets a new image, because
    ''' the input is cloned first.
    ''' </summary>
    Public Shared Function GetThumb(ByVal OfImage As Image, ByVal Size As Integer, ByVal IsSquare As Boolean) As Image
        OfImage = OfImage.Clone

        Dim imgWIn As Integer = OfImage.Width
        Dim imgHIn As Integer = OfImage.Height


        ' A clone that needs no scaling is returned as it is. When IsSquare is True it is padded
        ' instead, and the clone is disposed.
        If imgWIn <= Size AndAlso imgHIn <= Size Then
            If IsSquare Then
                Dim Squared As Image = CenterImage(OfImage, New Size(Size, Size))
                OfImage.Dispose()
                Return Squared
            Else
                Return OfImage
            End If
        End If


        Dim BitMapOut As Bitmap
        Dim outWid, outHt As Integer
        Dim imgAspRat As Double

        ' Example: 800 by 600 with Size 200 gives a ratio of 4, outWid 200 and outHt 150.
        ' Assigning the Double quotient to an Integer rounds it, so 801 by 600 gives 149.8, which
        ' becomes 150.
        If imgWIn > imgHIn Then
            imgAspRat = imgWIn / Size
            outWid = Size
            outHt = imgHIn / imgAspRat
        Else
            imgAspRat = imgHIn / Size
            outHt = Size
            outWid = imgWIn / imgAspRat
        End If

        BitMapOut = New Bitmap(outWid, outHt)
        Dim rectOut As New Rectangle(0, 0, outWid, outHt)
        Dim gOut As Graphics = Graphics.FromImage(BitMapOut)
        gOut.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        gOut.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        gOut.InterpolationMode = Drawing2D.InterpolationMode.High
        gOut.DrawImage(OfImage, rectOut, 0, 0, imgWIn, imgHIn, GraphicsUnit.Pixel)
        gOut.Dispose()


        Dim info As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
        Dim i As Integer

        For i = 0 To info.Length() - 1
            If info(i).FormatDescription.Equals("JPEG") Then
                Exit For
            End If
        Next

        Dim qualityEncoder As Encoder = Encoder.Quality
        Dim myEncoderParameters As New EncoderParameters(1)
        Dim myEncoderParameter As New EncoderParameter(qualityEncoder, 60L)
        myEncoderParameters.Param(0) = myEncoderParameter


        ' The clone has been drawn into BitMapOut and is no longer needed.
        OfImage.Dispose()

        If IsSquare Then
            Return CenterImage(BitMapOut, New Size(Size, Size))
        Else
            Return BitMapOut
        End If
    End Function

    Private Shared Function ThumbnailCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Fits the image's aspect ratio inside Bounds and centres it there. Example: a 400 by 200
    ''' image in a 100 by 100 box at (10, 10) gives w = 100 and h = 50, so the result is (10, 35,
    ''' 100, 50). Decimal keeps the fractional steps; the final Integer conversions round them.
    ''' </summary>
    Public Shared Function CenterImageBounds(ByVal Image As Image, ByVal Bounds As Rectangle) As Rectangle
        Dim ret As Rectangle = Bounds
        Dim ImgSize As Size = Image.Size
        Dim size As Size = Bounds.Size

        Dim w As Decimal = size.Width
        Dim h As Decimal = w / ImgSize.Width * ImgSize.Height
        If h > size.Height Then
            h = size.Height
            w = h / ImgSize.Height * ImgSize.Width
        End If

        ret.Y += (size.Height - h) / 2
        ret.X += (size.Width - w) / 2
        ret.Size = New Size(w, h)
        Return ret
    End Function

    ''' <summary>
    ''' Returns a new bitmap of exactly Size with the image centred on it. It returns Nothing for
    ''' Nothing, and a plain copy when the sizes already match.
    ''' </summary>
    Public Shared Function CenterImage(ByVal Image As Image, ByVal Size As Size) As Image
        If Image Is Nothing Then Return Nothing
        If Size.Equals(Image.Size) Then Return New Bitmap(Image)
        ' Shrinks with the smaller target side as bound, so the thumb fits both sides. Example: a
        ' 600 by 600 image for 300 by 200 becomes 200 by 200 and is drawn at (50, 0). Because
        ' GetThumb is called without IsSquare, it does not call back into CenterImage.
        If Image.Height > Size.Height OrElse Image.Width > Size.Width Then
            If Size.Height < Size.Width Then
                Image = GetThumb(Image, Size.Height)
            Else
                Image = GetThumb(Image, Size.Width)
            End If
        End If
        Dim OutFormat As PixelFormat = Image.PixelFormat
        ' Graphics.FromImage cannot draw on indexed pixel formats, so palette images get a 32-bit
        ' ARGB canvas instead.
        If (OutFormat And PixelFormat.Indexed) = PixelFormat.Indexed Then OutFormat = PixelFormat.Format32bppArgb
        Dim BitmapOut As New Bitmap(Size.Width, Size.Height, OutFormat)
        Dim gr As Graphics = Graphics.FromImage(BitmapOut)
        ' Each offset is half of the spare space on that axis. Area not covered by the image keeps
        ' the new bitmap's zeroed pixels.
        gr.DrawImage(Image, CSng((Size.Width - Image.Width) / 2), CSng((Size.Height - Image.Height) / 2), CSng(Image.Width), CSng(Image.Height))
        gr.Dispose()
        Return BitmapOut
    End Function

    ''' <summary>
    ''' Reloads the JPEG that GetJpgFile wrote. A Bitmap built from a path keeps that file open
    ''' while it lives.
    ''' </summary>
    Public Shared Function GetJpg(ByVal Image As Image, ByVal CompressionLevel As Integer) As Image
        Return New Bitmap(GetJpgFile(Image, CompressionLevel).FileInfo.FullName)
    End Function

    ''' <summary>
    ''' Disposes the passed image when it returns, so the caller must not use it afterwards.
    ''' CompressionLevel becomes the JPEG quality parameter, which runs 0 to 100, where a higher
    ''' value means better quality and less compression.
    ''' </summary>
    Public Shared Function GetJpgFile(ByVal Image As Image, ByVal CompressionLevel As Integer) As File
        Using Image
            Dim myImageCodecInfo As ImageCodecInfo = GetEncoder(ImageFormat.Jpeg)

            ' Create an Encoder object based on the GUID  

            ' for the Quality parameter category.  
            Dim myEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality

            ' Create an EncoderParameters object.   
            ' An EncoderParameters object has an array of EncoderParameter  
            ' objects. In this case, there is only one   
            ' EncoderParameter object in the array.  
            Dim myEncoderParameters As New EncoderParameters(1)

            ' Save the bitmap as a JPEG file with quality level .  
            Dim myEncoderParameter As New EncoderParameter(myEncoder, CLng(CompressionLevel))
            myEncoderParameters.Param(0) = myEncoderParameter
            Dim Result As New TempFile("jpg")
            ' GDI+ writes the file itself, so it gets the system's form of the path.
            Image.Save(Result.FileInfo.FullName, myImageCodecInfo, myEncoderParameters)
            Return Result
        End Using

    End Function

    ''' <summary>
    ''' Matches encoders by FormatID GUID and returns Nothing when none is installed for the format.
    ''' </summary>
    Private Shared Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
        Dim codec As ImageCodecInfo

        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing

    End Function

    Public Shared Function GetImageClone(ByVal [File] As File) As Image
        Return GetImageClone([File].Image)
    End Function

    ''' <summary>
    ''' Takes ownership of Image. It disposes Image and returns a copy made through GetThumb. When
    ''' the bound from Number.Higher covers both sides, that copy is unscaled.
    ''' </summary>
    Public Shared Function GetImageClone(ByVal Image As Image) As Image
        If Image IsNot Nothing Then
            Dim Result As Image = GetThumb(Image, Number.Higher(Image.Size.Width, Image.Size.Height))
            Image.Dispose()
            Image = Result
        End If
        Return Image
    End Function

    ''' <summary>
    ''' Png is 2 and the members after it count on from there, so Bmp is 3 through MemoryBmp at 11.
    ''' Inserting or reordering members changes these values. Empty stands for any format the
    ''' mapping below does not know.
    ''' </summary>
    Public Enum ImageFormats
        Empty = 0
        Jpeg = 1
        Png = 2
        Bmp
        Tiff
        Emf
        Exif
        Gif
        Wmf
        Icon
        MemoryBmp
    End Enum

    Public Shared Function GetImageFormat(ByVal Image As Image) As ImageFormats
        Return ImageFormatOf(Image.RawFormat)
    End Function


    ''' <summary>
    ''' Returns an extension without a dot. Formats not listed take the enum name, so Png gives
    ''' "Png" and Gif gives "Gif". Empty gives an empty string.
    ''' </summary>
    Public Shared Function GetExtention(ByVal Image As Image) As String
        Dim Format As ImageFormats = GetImageFormat(Image)
        Select Case Format
            Case ImageFormats.Jpeg
                Return "Jpg"
            Case ImageFormats.Tiff
                Return "Tif"
            Case ImageFormats.Icon
                Return "Ico"
            Case ImageFormats.MemoryBmp
                Return "Bmp"
            Case ImageFormats.Empty
                Return ""
            Case Else
                Return Format.ToString()
        End Select
    End Function

    ''' <summary>
    ''' Errors while saving or running are reported through [Do].Msg, and Nothing is returned
    ''' instead of a process.
    ''' </summary>
    Public Shared Function ShowImage(ByVal Image As Image) As Process
        Try
            Dim Tmp As File = SaveImage(Image)
            If Tmp IsNot Nothing Then
                Return Tmp.Run
            End If
        Catch ex As Exception
            [Do].Msg(NameOf(ShowImage), ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Saves with the image's own RawFormat.
    ''' </summary>
    Public Shared Function SaveImage(ByVal Image As Image) As File
        Return SaveImage(Image, Image.RawFormat)
    End Function

    Public Shared Function SaveImage(ByVal Image As Image, ByVal Format As ImageFormat) As File
        Dim Result As New TempFile
        If SaveImage(Image, Format, Result) Then Return Result
        Return Nothing
    End Function

    Public Shared Function SaveImage(ByVal Image As Image, ByVal File As File) As Boolean
        Return SaveImage(Image, Image.RawFormat, File)
    End Function

    ''' <summary>
    ''' The extension always comes from the image's RawFormat, even when Format differs. When
    ''' File.Dir.Exists is False, DoNotExistsMessage is shown before the exception is reported.
    ''' </summary>
    Public Shared Function SaveImage(ByVal Image As Image, ByVal Format As ImageFormat, ByVal File As File) As Boolean
        Try
            File.Ext = GetExtention(Image)
            Image.Save(File.LongName, Format)
            Return True
        Catch e As Exception
            If Not File.Dir.Exists Then
                File.Dir.DoNotExistsMessage()
            End If
            [Do].Msg(NameOf(SaveImage), e)

        End Try
        Return False
    End Function

    Public Shared Function ConvertImage(ByVal Image As Image, ByVal Format As ImageFormats) As Image
        Dim FormatOf As ImageFormat = ImageFormatOf(Format)
        Return ConvertImage(Image, FormatOf)
    End Function

    ''' <summary>
    ''' When the formats already match, the same instance is returned rather than a copy. Otherwise
    ''' the image is re-encoded through a file and loaded again from Result.Image.
    ''' </summary>
    Public Shared Function ConvertImage(ByVal Image As Image, ByVal Format As ImageFormat) As Image
        Try


            If Image.RawFormat.Equals(Format) Then Return Image

            Dim Result As File = ConvertImageToFile(Image, Format)

            If Result IsNot Nothing AndAlso Result.Exists Then Return Result.Image

        Catch ex As Exception
            [Do].Msg(NameOf(ConvertImage), ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Draws the image onto a white canvas before saving, so transparent areas become white in the
    ''' target format. The extension comes from Format.ToString, for example "Jpeg" for
    ''' ImageFormat.Jpeg.
    ''' </summary>
    Public Shared Function ConvertImageToFile(ByVal Image As Image, ByVal Format As ImageFormat) As File
        Try
            Dim File As New TempFile
            File.Ext = Format.ToString

            Dim BitmapTemp As New Bitmap(Image.Size.Width, Image.Size.Height)
            Try
                ' DrawImageUnscaled sizes by physical resolution, so matching the DPI keeps the
                ' drawing one source pixel to one canvas pixel.
                BitmapTemp.SetResolution(Image.HorizontalResolution, Image.VerticalResolution)
                ' Create a new graphic from bitmap
                Using G = System.Drawing.Graphics.FromImage(BitmapTemp)
                    ' Clear graphic to white
                    G.Clear(Color.White)
                    G.DrawImageUnscaled(Image, 0, 0)
                End Using
                BitmapTemp.Save(File.LongName, Format)
            Finally
                ' The canvas is disposed even when Save throws; the outer Catch then reports the
                ' error and returns Nothing.
                If BitmapTemp IsNot Nothing Then
                    CType(BitmapTemp, IDisposable).Dispose()
                End If
            End Try

            Return File
        Catch ex As Exception
            [Do].Msg(NameOf(ConvertImage), ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Empty and unknown values map to Nothing. ConvertImage then fails inside its Try and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function ImageFormatOf(ByVal Format As ImageFormats) As ImageFormat
        Select Case Format
            Case ImageFormats.Jpeg
                Return ImageFormat.Jpeg
            Case ImageFormats.Png
                Return ImageFormat.Png
            Case ImageFormats.Bmp
                Return ImageFormat.Bmp
            Case ImageFormats.Tiff
                Return ImageFormat.Tiff
            Case ImageFormats.Emf
                Return ImageFormat.Emf
            Case ImageFormats.Exif
                Return ImageFormat.Exif
            Case ImageFormats.Gif
                Return ImageFormat.Gif
            Case ImageFormats.Wmf
                Return ImageFormat.Wmf
            Case ImageFormats.Icon
                Return ImageFormat.Icon
            Case ImageFormats.MemoryBmp
                Return ImageFormat.MemoryBmp

            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Compares with ImageFormat.Equals, which matches on the format GUID. Unmatched formats give
    ''' Empty.
    ''' </summary>
    Public Shared Function ImageFormatOf(ByVal Format As ImageFormat) As ImageFormats
        If Format.Equals(ImageFormat.Jpeg) Then
            Return ImageFormats.Jpeg
        ElseIf Format.Equals(ImageFormat.Png) Then
            Return ImageFormats.Png
        ElseIf Format.Equals(ImageFormat.Bmp) Then
            Return ImageFormats.Bmp
        ElseIf Format.Equals(ImageFormat.Tiff) Then
            Return ImageFormats.Tiff
        ElseIf Format.Equals(ImageFormat.Emf) Then
            Return ImageFormats.Emf
        ElseIf Format.Equals(ImageFormat.Exif) Then
            Return ImageFormats.Exif
        ElseIf Format.Equals(ImageFormat.Gif) Then
            Return ImageFormats.Gif
        ElseIf Format.Equals(ImageFormat.Wmf) Then
            Return ImageFormats.Wmf
        ElseIf Format.Equals(ImageFormat.Icon) Then
            Return ImageFormats.Icon
        ElseIf Format.Equals(ImageFormat.MemoryBmp) Then
            Return ImageFormats.MemoryBmp
        Else
            Return ImageFormats.Empty

        End If
    End Function

    ''' <summary>
    ''' Copies whatever is on screen over the control's area, so overlapping windows are captured
    ''' too. The caller owns the returned bitmap.
    ''' </summary>
    Public Shared Function GetScreenShotOf(ByVal Ctrl As System.Windows.Forms.Control) As Bitmap
        Dim bmpScreenshot As New Bitmap(Ctrl.Width, Ctrl.Height)
        'Create a Graphics object
        Dim g As Graphics = Graphics.FromImage(bmpScreenshot)
        ' Location is relative to the parent, so the parent converts it to screen coordinates. A
        ' control without a parent already has its Location in screen coordinates.
        Dim p As Point = If(Ctrl.Parent Is Nothing, Ctrl.Location, Ctrl.Parent.PointToScreen(Ctrl.Location))

        'Copy from the screen to the bitmap
        g.CopyFromScreen(p, Point.Empty, bmpScreenshot.Size)
        'Dispose the Graphics object
        g.Dispose()
        Return bmpScreenshot
    End Function

    ''' <summary>
    ''' Saves the image to a temporary file in its default encoding and returns that file's Content.
    ''' This is the reverse of GetImageFrom.
    ''' </summary>
    Public Shared Function GetFileDataOf(ByVal Image As Image) As String
        If Image IsNot Nothing Then
            Dim Tmp As New TempFile
            Image.Save(Tmp.LongName)
            GetFileDataOf = Tmp.Content
            Tmp.Delete()
            Tmp.Dispose()
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Writes FileData to a temporary file, reads it back through Tmp.Image, then deletes the file.
    ''' </summary>
    Public Shared Function GetImageFrom(ByVal FileData As String) As Image
        Dim Tmp As File = File.TempFile
        Tmp.Content = FileData
        GetImageFrom = Tmp.Image
        Tmp.Delete()
        Tmp.Dispose()
    End Function
    ''' <summary>
    ''' The extension is set only for a real image. Nothing leaves the temp file's default extension
    ''' and gives it empty content.
    ''' </summary>
    Public Shared Function GetFileFrom(ByVal Image As Image) As File
        Dim Result As File = File.TempFile
        If Image IsNot Nothing Then
            Result.Ext = GetExtention(Image)
        End If
        SetFileFrom(Image, Result)
        Return Result
    End Function

    ''' <summary>
    ''' Nothing writes empty content rather than removing the file.
    ''' </summary>
    Public Shared Sub SetFileFrom(ByVal Image As Image, ByVal File As File)
        If Image Is Nothing Then
            File.Content = String.Empty
        Else
            Image.Save(File.LongName)
        End If
    End Sub

    ''' <summary>
    ''' The default Bitmap format is 32-bit ARGB, so a translucent Color stays translucent in the
    ''' filled result.
    ''' </summary>
    Public Shared Function GetImageFromColor(ByVal Color As Color, ByVal Size As Size) As Image
        Dim Res As New Bitmap(Size.Width, Size.Height)
        Using G As Graphics = Graphics.FromImage(Res), B As New SolidBrush(Color)
            G.FillRectangle(B, New Rectangle(0, 0, Size.Width, Size.Height))
        End Using
        Return Res
    End Function
End Class
End Namespace
