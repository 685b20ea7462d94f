' Holds a list of File objects with lookups by full name, bulk delete and copy, clipboard
' transfer, sorting and persistence as a string collection. Lookups build a probe File from the
' given name, compare Name first and then let File's default member decide the match. Dispose
' disposes every File in the list and empties it. FilesItem wraps the list as the root node of a
' tree view, and the event argument classes pass a Files list to handlers, optionally with a
' Cancel flag.
Option Compare Text

Imports cc.NorlaRix.Build
Imports cc.NorlaRix.Text

Namespace NorlaRix.Data
Public Class Files
	Inherits List(Of File)
	Implements IDisposable

	''' <summary>
	''' Returns the default False when no file matches.
	''' </summary>
	Public Overloads Function Contains(ByVal LongName As String) As Boolean
		Dim File As File = New File(LongName)

		Dim Name As String = File.Name
		For Each file1 In Me
			' The Name comparison, case-insensitive under Option Compare Text, rules out most
			' files before File's default member is called with the probe.
			If file1.Name = Name _
			AndAlso file1(File) Then
				Return True
			End If
		Next
	End Function

	Public Sub New()
	End Sub

	Default Public Overloads ReadOnly Property Item(ByVal LongName As String) As File
		Get
			Dim File As File = New File(LongName)

			Dim Name As String = File.Name
			For Each file1 In Me
				If file1.Name = Name _
				AndAlso file1(File) Then
					Return file1
				End If
			Next
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Removes only the first match; an empty name or no match returns False.
	''' </summary>
	Public Overloads Function Remove(ByVal LongName As String) As Boolean
		If LongName > String.Empty Then
			Dim File As File = New File(LongName)

			Dim Name As String = File.Name
			For Each File1 In Me
				If File1.Name = Name _
				AndAlso File1(File) Then
					Return MyBase.Remove(File1)
				End If
			Next
		End If
	End Function

	Public Overloads Function RemoveDeleteFiles() As Boolean
		' Iterates over a copy because removing from the list inside its own For Each would throw.
		Dim Files As New Files()
		Files.AddRange(Me)
		For Each File In Files
			If File.HasDeleteFile() Then
				If MyBase.Remove(File) Then
					RemoveDeleteFiles = True
				End If
			End If
		Next
	End Function

	Public Overloads Function Clone() As Files
		' The new list holds the same File objects, so disposing either list disposes the files
		' shared with the other.
		Clone = New Files
		Clone.AddRange(Me)
	End Function

	Public Overloads Function Delete() As Boolean
		Return Delete(False)
	End Function

	Public Overloads Function Delete(ByVal IsDoMsg As Boolean) As Boolean
		Delete = True

		' Continues after a failed delete; the result is True only if every file was deleted.
		For Each File In Me
			If File.Delete(IsDoMsg) = False Then
				Delete = False
			End If
		Next
	End Function

	Public Overloads Sub ToClipBoard()
		ToClipBoard(Data.ClipBoard.FilesSetDropDownEffects.Copy)
	End Sub

	Public Overloads Sub ToClipBoard(ByVal Effect As Data.ClipBoard.FilesSetDropDownEffects)
		Dim ClipBoard As New Data.ClipBoard()
		ClipBoard.SetFiles(Me, Effect)
		ClipBoard.Quit()
	End Sub

	Public Overloads Function FromClipBoard() As Integer
		Dim ClipBoard As New Data.ClipBoard()
		' Files are appended to the current contents, and the count returned is the number read
		' from the clipboard.
		Dim Files As Files = ClipBoard.GetFiles()
		For Each File In Files
			Add(File)
		Next
		ClipBoard.Quit()
		Return Files.Count
	End Function

	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		' disposedValue ensures the files are disposed only on the first call.
		If Not Me.disposedValue Then
			For Each File In Me
				File.Dispose()
			Next

			Clear()
		End If
		Me.disposedValue = True
	End Sub

	Private mTreeItem As FilesItem
	Public ReadOnly Property TreeItem As ITreeItem
		Get
			If mTreeItem Is Nothing Then
				mTreeItem = New FilesItem(Me)
			End If
			Return mTreeItem
		End Get
	End Property

	Public Enum SortModes
		FileName
		LongName
		LastTime
		Length
	End Enum

	Public Shared DefaultText As String = [To].Language("Dateien", "Files", "Files")

	Public Overloads Sub Sort(ByVal Mode As SortModes)
		Sort(Mode, True)
	End Sub

	Public Overloads Sub Sort(ByVal Mode As SortModes, ByVal Ascending As Boolean)
		MyBase.Sort(New Comparer(Mode, Ascending))
	End Sub

	Public Overloads Sub Sort(ByVal Comparer As System.Collections.Generic.Comparer(Of File))
		MyBase.Sort(Comparer)
	End Sub

	Private Class Comparer
		Inherits Generic.Comparer(Of File)
		Private ReadOnly Mode As SortModes
		Private ReadOnly Ascending As Boolean
		Sub New(ByVal Mode As SortModes, ByVal Ascending As Boolean)
			Me.Ascending = Ascending
			Me.Mode = Mode
		End Sub

		Public Overrides Function Compare(ByVal x As File, ByVal y As File) As Integer

			' String comparisons here are case-insensitive because of Option Compare Text.
			Select Case Mode
				Case SortModes.LastTime
					Dim dx = x.LastTime
					Dim dy = y.LastTime
					' Equal times fall back to the name, so files with the same time end up in
					' name order.
					If dx > dy Then
						Compare = 1
					ElseIf dx < dy Then
						Compare = -1
					ElseIf x.Name > y.Name Then
						Compare = 1
					ElseIf x.Name < y.Name Then
						Compare = -1
					End If

				' In this and the following modes a tie leaves Compare at its default of 0.
				Case SortModes.FileName
					Dim sx = x.Name
					Dim sy = y.Name
					If sx > sy Then
						Compare = 1
					ElseIf sx < sy Then
						Compare = -1
					End If

				Case SortModes.LongName
					Dim sx = x.LongName
					Dim sy = y.LongName
					If sx > sy Then
						Compare = 1
					ElseIf sx < sy Then
						Compare = -1
					End If

				Case SortModes.Length
					Dim lx = x.Length
					Dim ly = y.Length
					If lx > ly Then
						Compare = 1
					ElseIf lx < ly Then
						Compare = -1
					End If
			End Select

			' Descending order negates the result, e.g. 1 becomes -1, so the same comparisons
			' serve both directions.
			If Ascending = False Then
				Compare = 0 - Compare
			End If
		End Function
	End Class

	Public Overloads Function Copy(ByVal toDir As Data.Dir) As Boolean
		Return Copy(toDir, False)
	End Function

	Public Overloads Function Copy(ByVal toDir As Data.Dir, ByVal IsDoMsg As Boolean) As Boolean
		Copy = True
		For Each file In Me
			' Each file is tried even after a failure; with IsDoMsg a message is shown for every
			' file that could not be copied.
			If file.Copy(toDir).Done = False Then
				Copy = False
				If IsDoMsg Then
					file.Do.CanNotCopyMsg()
				End If
			End If
		Next
	End Function

	Public Sub FromStringCollection(ByVal FileNames As StringCollection)
		' Adds to the existing contents without clearing them.
		For Each FileName In FileNames
			Dim File As New File(FileName)
			Add(File)
		Next
	End Sub

	Public Function ToStringCollection() As StringCollection
		ToStringCollection = New StringCollection()
		For Each File In Me
			ToStringCollection.Add(File.LongName)
		Next
	End Function

	Public Function ToBag() As Data.Bag
		Dim Bag As New Data.Bag
		' The names are stored under the "Files" key, which FromBag reads back.
		Bag.StringCollection("Files") = ToStringCollection()
		Return Bag
	End Function

	Public Sub FromBag(ByVal Bag As Data.Bag)
		FromStringCollection(Bag.StringCollection("Files"))
	End Sub

#Region "IDisposable Support"
	Private disposedValue As Boolean = False    ' Per rilevare chiamate ridondanti

	' IDisposable
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region
End Class

''' <summary>
''' Root tree node for a Files list: it has no parent, and each read of SubItems marks the file
''' nodes with it as their parent.
''' </summary>
Public Class FilesItem
	Implements ITreeItem

	Public ReadOnly Files As Files
	Public Sub New(ByVal Files As Files)
		Me.Files = Files
	End Sub

	Public ReadOnly Property HasSubItems As Boolean Implements ITreeItem.HasSubItems
		Get
			Return Files.Count > 0
		End Get
	End Property

	Private mImageItem As ImageItem
	Public Property ImageItem As ImageItem Implements ITreeItem.ImageItem
		Get
			If mImageItem Is Nothing Then
				Return Nothing
			Else
				Return mImageItem
			End If
		End Get
		Set(ByVal value As ImageItem)
			mImageItem = value
		End Set
	End Property

	Public ReadOnly Property Item As Object Implements ITreeItem.Item
		Get
			Return Files
		End Get
	End Property

	Public ReadOnly Property Name As String Implements ITreeItem.Name
		Get
			' Name is fixed, while Text shows the localised DefaultText unless set.
			Return "Files"
		End Get
	End Property

	Public ReadOnly Property ParentItem As ITreeItem Implements ITreeItem.ParentItem
		Get
			Return Nothing
		End Get
	End Property

	Private mSubItems As TreeItems
	Public ReadOnly Property SubItems As ITreeItems Implements ITreeItem.SubItems
		Get
			' The same TreeItems instance is cleared and refilled on every read.
			If mSubItems Is Nothing Then
				mSubItems = New TreeItems(Me)
			Else
				mSubItems.Clear()
			End If

			For Each File In Files
				CType(File.TreeItem, FileTreeItem).mParentItem = Me
				mSubItems.Add(File.TreeItem)
			Next

			Return mSubItems
		End Get
	End Property

	Private mText As String
	Public Property Text As String Implements ITreeItem.Text
		Get
			If mText = "" Then
				Return Data.Files.DefaultText
			Else
				Return mText
			End If
		End Get
		Set(ByVal value As String)
			mText = value
		End Set
	End Property
End Class

Public Class FilesEventArgs
	Inherits EventArgs
	Public ReadOnly Files As Files
	Sub New(ByVal Files As Files)
		Me.Files = Files
	End Sub
End Class

Public Class FilesBeforeEventArgs
	Inherits FilesEventArgs
	''' <summary>
	''' Set by a handler to signal cancelling; what happens then is up to the code raising the
	''' event.
	''' </summary>
	Public Cancel As Boolean
	Sub New(ByVal Files As Files)
		MyBase.New(Files)
	End Sub
End Class
End Namespace
