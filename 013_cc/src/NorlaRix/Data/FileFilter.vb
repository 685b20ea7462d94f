' Builds and parses filter strings of the pipe-separated "text|pattern|text|pattern" form used by
' file dialogs, held as a list of FilterItem entries. Entries store bare extensions without the
' "*." prefix, and the Filter getter adds it back to each extension. FilterIndex is one-based like
' a dialog's filter index, and Extention and SetFilterIndex translate between it and an entry's
' extension. The FilterItem subclasses are ready-made entries whose texts are localised through
' [To].Language.
Option Compare Text

Imports cc.NorlaRix.Text

Namespace NorlaRix.Data
Public Class FileFilter
	Inherits List(Of FilterItem)

	Public IsCheckFileExists As Boolean = True
	Public IsCheckPathExists As Boolean = True
	Public IsAddExtention As Boolean = True

	Public FilterIndex As Integer

	Public Sub New()
	End Sub

	Public Sub New(ByVal Filter As String)
		Me.Filter = Filter
	End Sub

	Public Property Filter As String
		Get
			Dim mFilter As String = String.Empty
			For Each FilterItem In Me
				If mFilter > "" Then
					mFilter &= "|"
				End If

				' Commas count as separators too, so "xls,xlsx" becomes "xls;xlsx" before
				' splitting.
				Dim mExtention = FilterItem.Extention
				mExtention = mExtention.Replace(",", ";")
				If mExtention.IndexOf(";") >= 0 Then
					' Each part gets "*." prepended, e.g. text "Excel file" with "xls;xlsx" gives
					' "Excel file|*.xls;*.xlsx".
					Dim Ext = mExtention.Split(";"c)
					mExtention = ""
					For Each ExtentionItem In Ext
						If mExtention = "" Then
							mExtention &= "*." & ExtentionItem
						Else
							mExtention &= ";*." & ExtentionItem
						End If
					Next
					mFilter &= FilterItem.Text & "|" & mExtention
				Else
					' A single extension with a dot past its first character is written unchanged;
					' otherwise "*." is added, so "pdf" becomes "*.pdf" and the stored "*" of the
					' all-files entry becomes "*.*".
					If FilterItem.Extention > "" AndAlso FilterItem.Extention.IndexOf(".") > 0 Then
						mFilter &= FilterItem.Text & "|" & FilterItem.Extention
					Else
						mFilter &= FilterItem.Text & "|*." & FilterItem.Extention
					End If
				End If
			Next

			Return mFilter
		End Get
		Set(ByVal value As String)
			Clear()
			' An empty or Nothing string leaves the list empty.
			If value = "" Then
				Exit Property
			End If

			' Parts are taken in pairs of text and pattern, so the string needs an even number of
			' parts; "Text|*.txt|All|*.*" gives two entries with extensions "txt" and "*".
			Dim Args = value.Split("|"c)
			For I = 0 To Args.Length - 1 Step 2
				Dim FilterItem As New FilterItem(Args(I), Args(I + 1))
				Add(FilterItem)
			Next
		End Set
	End Property

	Public ReadOnly Property Extention As String
		Get
			' Converts the one-based FilterIndex to a list index; entries containing a wildcard,
			' such as the all-files entry, give an empty string, and a list such as "xls;xlsx" is
			' returned whole.
			Dim I As Integer = FilterIndex - 1
			If I >= 0 AndAlso Count > I AndAlso Item(I).Extention.IndexOf("*") < 0 Then
				Return Item(I).Extention
			Else
				Return String.Empty
			End If
		End Get
	End Property

	Public Overloads Sub Add(ByVal Text As String, ByVal Extention As String)
		Dim FilterItem As New FilterItem(Text, Extention)
		MyBase.Add(FilterItem)
	End Sub

	Public Sub AddAllFilesItem()
		Add([To].Language("Alle Dateien", "Tutti i files", "All files"), "*.*")
	End Sub

	''' <summary>
	''' Picks the first entry whose extension text contains Ext ignoring case, so "xls" can match
	''' "xl*;xlsx;..." before a later "xls;xlsx" entry; with no match or an empty Ext it returns
	''' False and leaves FilterIndex unchanged.
	''' </summary>
	Public Function SetFilterIndex(ByVal Ext As String) As Boolean
		If Ext > "" Then
			For Each FilterItem In Me
				If FilterItem.Extention.IndexOf(Ext, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
					FilterIndex = IndexOf(FilterItem) + 1
					Return True
				End If
			Next
		End If
	End Function

	Public Overrides Function ToString() As String
		Return Filter
	End Function
End Class

Public Class FilterItem
	Public Text As String
	Private mExtention As String
	Sub New()
	End Sub
	Sub New(ByVal Text As String, ByVal Extention As String)
		Me.Text = Text
		Me.Extention = Extention
	End Sub

	Public Property Extention As String
		Get
			' Nothing reads back as an empty string, so callers can call string methods on the
			' result.
			If mExtention Is Nothing Then
				mExtention = ""
			End If
			Return mExtention
		End Get
		Set(ByVal value As String)
			' Every "*." in the value is removed, not only the leading one, so "*.bmp;*.jpg" is
			' stored as "bmp;jpg"; a value without the leading "*." is stored untouched.
			If value IsNot Nothing AndAlso value.StartsWith("*.") Then
				mExtention = value.Replace("*.", "")
			Else
				mExtention = value
			End If
		End Set
	End Property
End Class

Public Class TextFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("Text-Datei", "File di testo", "Text file"), "txt")
	End Sub
End Class

Public Class CsvFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("CSV-Datei für Excel", "CSV-File per Excel", "CSV-File for Excel"), "csv")
	End Sub
End Class

Public Class OfficeFilterItem
	Inherits FilterItem
	''' <summary>
	''' Wildcards inside the extensions, such as "doc*", make FileFilter.Extention return an empty
	''' string for this entry.
	''' </summary>
	Sub New()
		MyBase.New("Microsoft Office", "doc*;dot;xl*;ppt*;pub*;xsn;mdb*")
	End Sub
End Class

Public Class ExcelAllFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("Alle Excel-Dateien", "Tutti i files Excel", "All Excel files"), "xl*;xlsx;xlsm;xlsb;xlam;xltx;xltm;xls;xla;xlt;xlm;xlw")
	End Sub
End Class

Public Class ExcelFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("Excel-Datei", "File di Excel", "Excel file"), "xls;xlsx")
	End Sub
End Class

Public Class Excel2010FilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New("Excel " & [To].Language("Arbeitsmappe", "Cartella di lavoro", "Workbook"),
			 "xlsx;xlsm;xlsb")
	End Sub
End Class

Public Class Excel97FilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New("Excel 97-2003 " & [To].Language("Arbeitsmappe", "Cartella di lavoro", "Workbook"),
			 "xls;xla;xlt;xlm;xlw")
	End Sub
End Class

Public Class WordFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("Word-Datei", "File di Word", "Word file"), "doc;docx")
	End Sub
End Class

Public Class PowerPointFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("PowerPoint-Datei", "File di PowerPoint", "PowerPoint file"), "ppt;pptx")
	End Sub
End Class

Public Class ImagesFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New([To].Language("Alle Bildformate", "Tutti i formati", "All Formats"), "*.bmp;*.jpg;*.jpeg;*.png;*.pcx;*.tif;*.tga;*.wpg")
	End Sub
End Class

Public Class PdfFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New("Adobe Pdf " & [To].Language("Datei", "File", "File"), "pdf")
	End Sub
End Class


Public Class XmlFilterItem
	Inherits FilterItem
	Sub New()
		MyBase.New("Xml " & [To].Language("Datei", "File", "File"), "Xml")
	End Sub
End Class


Public Class FileImageFilter
	Inherits FileFilter
	Sub New()
		' The string goes through the Filter setter, which strips the "*." prefixes, so each entry
		' holds bare extensions such as "jpg;jpeg".
		MyBase.New([To].Language("Alle Bildformate", "Tutti i formati", "All Formats") & "|*.bmp;*.jpg;*.jpeg;*.png;*.pcx;*.tif;*.tga;*.wpg |" _
		  & "Bitmap (*.bmp)|*.bmp|" _
		  & "JPeg Formats (*.jpg)|*.jpg;*.jpeg|" _
		  & "PNG-Portable Network Graphics (*.png)|*.png|" _
		  & "ZSoft PaintBrush (*.pcx)|*.pcx|" _
		  & "Tagged Image Format (*.tif)|*.tif|" _
		  & "Truevision TARGA (*.tga)|*.tga|" _
		  & "Word Perfect Graphic (*.wpg)|*.wpg")
	End Sub

	''' <summary>
	''' The all-files entry is appended after all the image entries.
	''' </summary>
	Sub New(ByVal AddAllFiles As Boolean)
		Me.New()
		If AddAllFiles Then
			AddAllFilesItem()
		End If
	End Sub
End Class
End Namespace
