' Keeps a DataBox opened from a File under a box name, together with a snapshot of its XML and the
' file's last write time. The snapshot lets IsChanged tell whether the box was edited, and the
' time lets Refresh tell whether the file changed so the box must be reopened. Box opens lazily
' and, with IsAutoRefresh, checks for a reload on each read. FileBoxes groups several such boxes,
' finds them by name and saves, refreshes or closes them together.
Option Compare Text

Namespace NorlaRix.Data
Public Class FileBox
	Public ReadOnly BoxName As String
	Public ReadOnly Year As Integer
	Public IsAutoRefresh As Boolean

	Public Sub New(ByVal BoxName As String)
		Me.BoxName = BoxName
	End Sub
	Public Sub New(ByVal BoxName As String, ByVal Year As Integer)
		Me.BoxName = BoxName
		Me.Year = Year
	End Sub

	Public Sub New(ByVal BoxName As String, ByVal File As File)
		Me.BoxName = BoxName
		Me.File = File
	End Sub

	Private mFile As File
	Public Property File As File
		Get
			Return mFile
		End Get
		Set(ByVal value As File)
			' Switching to another file drops the open box so the next Box read opens it from the
			' new file.
			If Not mFile = value Then
				CloseBox()
			End If

			mFile = value
			SetFileTime()
		End Set
	End Property

	Private FileTime As Date
	Private mBox As DataBox
	Private mBoxContent As String
	Public Tag As Object = Nothing

	Public ReadOnly Property Box As DataBox
		Get
			' Also reopens when the box was opened from a File other than the current one.
			If mBox Is Nothing OrElse Not mBox.File = File Then
				CloseBox()

				If File IsNot Nothing Then
					mBox = File.NewBox(BoxName)
					mBoxContent = mBox.ToXml()
					SetFileTime()
				End If
			Else
				If IsAutoRefresh Then
					Refresh()
				End If
			End If
			Return mBox
		End Get
	End Property

	Public Sub Refresh()
		Dim WasAutoRefresh As Boolean = IsAutoRefresh
		' Turned off while reading Box, since the Box getter calls Refresh when auto refresh is on
		' and would otherwise call back into this method.
		IsAutoRefresh = False

		If Box IsNot Nothing AndAlso Box.File IsNot Nothing Then
			' Reopens when the file's time differs from the one stored at open or save, which
			' discards unsaved edits.
			If Box.File.LastTime <> FileTime OrElse Not Box.File = mFile Then
				CloseBox()
				mBox = Box
			End If
		End If

		IsAutoRefresh = WasAutoRefresh
	End Sub

	Public Sub CloseBox()
		If mBox IsNot Nothing Then
			mBox.Dispose()
			mBox = Nothing
			mBoxContent = Nothing
			Me.Tag = Nothing
		End If
	End Sub

	Private Sub SetFileTime()
		Dim FileTime As Date
		' A missing or empty file stores the default date.
		If mFile IsNot Nothing AndAlso mFile.IsEmpty = False Then
			FileTime = mFile.LastTime
		Else
			FileTime = Nothing
		End If
		Me.FileTime = FileTime
	End Sub

	Public ReadOnly Property IsChanged As Boolean
		Get
			If mBox IsNot Nothing Then
				' Compares the current XML with the snapshot taken at open or last save; with no
				' open box this yields False.
				Return mBoxContent <> mBox.ToXml()
			End If
		End Get
	End Property

	Public Function Save() As Boolean
		' Auto refresh is held off while reading Box, so a reload does not discard edits.
		Dim WasAutoRefresh As Boolean = IsAutoRefresh
		IsAutoRefresh = False
		Dim CurrentBox As DataBox = Box
		IsAutoRefresh = WasAutoRefresh
		' With no box or a failed write the function falls back to the default False.
		If CurrentBox IsNot Nothing Then
			If IsChanged = False Then
				Return True
			ElseIf mBox.SaveToFile() Then
				' The snapshot and time are renewed after writing, so the box reads as unchanged
				' and Refresh will not reload it.
				mBoxContent = mBox.ToXml()
				SetFileTime()
				Return True
			End If
		End If
	End Function

	Public Sub Quit()
		CloseBox()
		If mFile IsNot Nothing Then
			File.Dispose()
			mFile = Nothing
		End If
	End Sub
End Class

Public Class FileBoxes
	Inherits List(Of FileBox)

	''' <summary>
	''' Returns the first box whose name matches, case-insensitively under Option Compare Text, or
	''' Nothing.
	''' </summary>
	Default Public Shadows ReadOnly Property Item(ByVal BoxName As String) As FileBox
		Get
			For Each item In Me
				If item.BoxName = BoxName Then
					Return item
				End If
			Next
			Return Nothing
		End Get
	End Property

	Private mIsAutoRefresh As Boolean
	Public Property IsAutoRefresh As Boolean
		Get
			Return mIsAutoRefresh
		End Get
		Set(ByVal value As Boolean)
			' Only boxes already in the list are updated; boxes added later keep their own
			' setting.
			mIsAutoRefresh = value
			For Each item As FileBox In Me
				item.IsAutoRefresh = value
			Next
		End Set
	End Property

	Public Sub Refresh()
		For Each item As FileBox In Me
			item.Refresh()
		Next
	End Sub

	Public Function Save() As Boolean
		Save = True
		' Every box is saved even after one fails; the result is True only if all succeed.
		For Each Box In Me
			If Not Box.Save() Then
				Save = False
			End If
		Next
	End Function

	Public Sub Quit()
		For Each item As FileBox In Me
			item.Quit()
		Next
		' Each box has closed its DataBox and disposed its File before the list is emptied.
		Clear()
	End Sub
End Class
End Namespace
