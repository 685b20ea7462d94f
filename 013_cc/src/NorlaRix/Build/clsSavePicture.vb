' Saves an image item's sized bitmaps as files in one directory and reads them back. ImageDir ties
' a directory to an ImageItem. Save writes each size the item holds to a path from FileNameOf.
' ImageFiles rescans the directory for files named after it plus a size suffix, and GetImageItem
' turns that scan into an item when none was set. ImageFile loads or saves one sized file, and
' ImageFiles lists them.
Option Compare Text
Imports System.Drawing
Namespace NorlaRix.Build
Public Class ImageDir
	Inherits cc.NorlaRix.Data.Dir

	Dim mImageItem As ImageItem
	Dim mImageFiles As ImageFiles
	Sub New(Dir As cc.NorlaRix.Data.Dir)
		MyBase.New(Dir.LongName)
	End Sub
	Sub New(PrivateImageDir As cc.NorlaRix.Data.Dir, ByVal ImageItem As ImageItem)
		' Opens the entry that PrivateImageDir's Item lookup returns for the item's name and keeps
		' the item, so reading ImageItem needs no disk load.
		MyBase.New(PrivateImageDir.Item(ImageItem.Name).LongName)
		Me.mImageItem = ImageItem
  End Sub
  Public Property ImageItem As ImageItem
    Get
      If mImageItem Is Nothing Then
        mImageItem = GetImageItem()
      End If
      Return mImageItem
    End Get
    Set(value As ImageItem)
      mImageItem = value
    End Set
  End Property
  ''' <summary>
  ''' Returns True only if the directory can be created and every write succeeds. Otherwise it
  ''' returns the default False, reports any exception through Do.Msg and puts the previous item
  ''' back.
  ''' </summary>
  Public Function Save(ByVal ImageItem As ImageItem) As Boolean
    If Me.Create Then
      Dim Ret As ImageItem = mImageItem
      ' The new item must be current before writing, because FileNameOf reads
      ' Me.ImageItem.ImageFiles to choose each name and extension.
      mImageItem = ImageItem
      ' Old files are removed first so that sizes the new item lacks do not survive.
      Me.DeleteAllFiles()

      Try
        Dim FNBase As String = FileDir & Name

        If Not ImageItem.Image16 Is Nothing Then
          ImageItem.Image16.Save(FileNameOf(ImageSizes.x16))
        End If
        If Not ImageItem.Image24 Is Nothing Then
          ImageItem.Image24.Save(FileNameOf(ImageSizes.x24))
        End If
        If Not ImageItem.Image32 Is Nothing Then
          ImageItem.Image32.Save(FileNameOf(ImageSizes.x32))
        End If
        If Not ImageItem.Image48 Is Nothing Then
          ImageItem.Image48.Save(FileNameOf(ImageSizes.x48))
        End If
				If Not ImageItem.Image64 Is Nothing Then
					ImageItem.Image64.Save(FileNameOf(ImageSizes.x64))
				End If
				If Not ImageItem.Image128 Is Nothing Then
					ImageItem.Image128.Save(FileNameOf(ImageSizes.x128))
				End If
				If Not ImageItem.Image256 Is Nothing Then
					ImageItem.Image256.Save(FileNameOf(ImageSizes.x256))
				End If

				mImageItem = ImageItem
        ' The item's own list becomes the cache. The ImageFiles read below then clears that same
        ' list and refills it from the files now on disk before it is assigned back.
        mImageFiles = ImageItem.ImageFiles
        ImageItem.ImageFiles = Me.ImageFiles

        Return True
      Catch ex As Exception
        mImageItem = Ret
        [Do].Msg(ex)
      End Try
    End If
  End Function
  ''' <summary>
  ''' A listed file whose lowercased short name equals FileDir plus the lowercased directory name is
  ''' returned as is. Otherwise the last listed file's extension is used, or "bmp" when there is
  ''' none. Name "Arrow" with no listed files gives FileDir &amp; "arrow32.bmp" for x32, which
  ''' Path.GetFullPath makes absolute.
  ''' </summary>
  Function FileNameOf(ByVal ImageSize As ImageSizes) As String
    Dim Ext As String = ""
    Dim Ret As String
    Dim Base As String = FileDir & Name.ToLower
    If Not Me.ImageItem.ImageFiles Is Nothing Then
      For Each IF1 As ImageFile In Me.ImageItem.ImageFiles
        Ext = IF1.Ext
        If IF1.ShortName.ToLower = Base Then
          Return IF1.LongName
				End If
      Next
    End If
        If Ext = "" Then
            Ext = "bmp"
		End If
        Select Case ImageSize
            Case ImageSizes.x16
                Ret = Base & "16." & Ext
            Case ImageSizes.x24
                Ret = Base & "24." & Ext
            Case ImageSizes.x32
                Ret = Base & "32." & Ext
            Case ImageSizes.x48
                Ret = Base & "48." & Ext
			Case ImageSizes.x64
				Ret = Base & "64." & Ext
			Case ImageSizes.x128
				Ret = Base & "128." & Ext
			Case ImageSizes.x256
				Ret = Base & "256." & Ext
			Case Else
                Ret = Base & "." & Ext
        End Select
        Return System.IO.Path.GetFullPath(Ret)
    End Function
''' <summary>
''' Rebuilt on every read by reusing the cached list, so lists held from earlier reads change too.
''' For a directory "Arrow", a file with short name "arrow48" becomes an x48 entry, and names
''' without one of the seven size suffixes are skipped.
''' </summary>
Public ReadOnly Property ImageFiles As ImageFiles
  Get
    If mImageFiles Is Nothing Then
      mImageFiles = New ImageFiles(Me)
    End If
    mImageFiles.Clear()
    For Each F As Data.File In Me.Files
      Dim Name As String = Me.Name.ToLower
      Dim fn As String = F.ShortName.ToLower
      If fn = Name & "16" Then
        mImageFiles.Add(New ImageFile(F, ImageSizes.x16))
      ElseIf fn = Name & "24" Then
        mImageFiles.Add(New ImageFile(F, ImageSizes.x24))
      ElseIf fn = Name & "32" Then
        mImageFiles.Add(New ImageFile(F, ImageSizes.x32))
      ElseIf fn = Name & "48" Then
        mImageFiles.Add(New ImageFile(F, ImageSizes.x48))
			ElseIf fn = Name & "64" Then
				mImageFiles.Add(New ImageFile(F, ImageSizes.x64))
      ElseIf fn = Name & "128" Then
				mImageFiles.Add(New ImageFile(F, ImageSizes.x128))
      ElseIf fn = Name & "256" Then
				mImageFiles.Add(New ImageFile(F, ImageSizes.x256))
			End If
		Next
		Return mImageFiles
  End Get
End Property
''' <summary>
''' Size slots whose file is missing or fails to load stay Nothing.
''' </summary>
Private Function GetImageItem() As ImageItem
	Dim Ret As New ImageItem
	Ret.Name = Name
	Ret.ImageFiles = ImageFiles
	For Each IF1 As ImageFile In Ret.ImageFiles
		Select Case IF1.ImageSize
			Case ImageSizes.x16
				Ret.Image16 = IF1.GetImage()
			Case ImageSizes.x24
				Ret.Image24 = IF1.GetImage()
			Case ImageSizes.x32
				Ret.Image32 = IF1.GetImage()
			Case ImageSizes.x48
				Ret.Image48 = IF1.GetImage()
			Case ImageSizes.x64
				Ret.Image64 = IF1.GetImage()
			Case ImageSizes.x128
				Ret.Image128 = IF1.GetImage()
			Case ImageSizes.x256
				Ret.Image256 = IF1.GetImage()
		End Select
	Next
	Return Ret
End Function
''' <summary>
''' Falls back to a new ImageFile at the path FileNameOf gives, and that file need not exist yet.
''' </summary>
Default Public ReadOnly Property ImageFile(ByVal ImageSize As ImageSizes) As ImageFile
	Get
		If Not Me.ImageItem.ImageFiles Is Nothing Then
		For Each IF1 As ImageFile In Me.ImageItem.ImageFiles
			If IF1.ImageSize = ImageSize Then
				Return IF1
			End If
		Next
		End If
		Return New ImageFile(Me.FileNameOf(ImageSize), ImageSize)
	End Get
End Property
End Class

Public Class ImageFile
	Inherits cc.NorlaRix.Data.File
	Public ImageSize As ImageSizes

	Public Sub New(ByVal FileName As String, ByVal ImageSize As ImageSizes)
		MyBase.New(FileName)
		Me.ImageSize = ImageSize
  End Sub
  Sub New(File As cc.NorlaRix.Data.File, ImageSize As ImageSizes)
    MyBase.New(File.LongName)
    Me.ImageSize = ImageSize
  End Sub
  ''' <summary>
  ''' A missing file or any load error gives Nothing. Otherwise the loaded bitmap is passed through
  ''' Graphic.Imaging.GetThumb at the width that ImageItem.SizeOf gives for this size.
  ''' </summary>
  Public Function GetImage() As Image
    If Exists() Then
      Try
        Using Bitmap As New Bitmap(FileInfo.FullName)
          GetImage = Graphic.Imaging.GetThumb(Bitmap, ImageItem.SizeOf(ImageSize).Width)
          Return GetImage
        End Using
      Catch ex As Exception

      End Try

    End If
    Return Nothing
  End Function
  ''' <summary>
  ''' Saves a clone and then disposes it, leaving the caller's image alone. It only overwrites a
  ''' file that already exists and returns False when the file is missing or the save fails.
  ''' </summary>
  Public Function SaveImage(ByVal Image As Image) As Boolean
    If Exists() Then
      Try
        Using I As Image = DirectCast(Image.Clone, Image)
          I.Save(LongName)
        End Using
        Return True
      Catch ex As Exception

      End Try
    End If
  End Function
End Class

Public Class ImageFiles
  Inherits System.Collections.Generic.List(Of ImageFile)
  Private mImageDir As ImageDir
  Public Sub New(ByVal ImageDir As ImageDir)
    mImageDir = ImageDir
  End Sub
    Public ReadOnly Property ImageDir As ImageDir
        Get
            Return mImageDir
        End Get
    End Property
    Public Function ImageFile(ByVal ImageSize As ImageSizes) As ImageFile
        For Each IF1 As ImageFile In Me
            If IF1.ImageSize = ImageSize Then
                Return IF1
            End If
        Next
        Return Nothing
    End Function
End Class
End Namespace
