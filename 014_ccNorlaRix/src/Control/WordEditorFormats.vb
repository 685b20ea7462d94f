' Supplies the file-dialog filter for the word editor and remembers the directory, file name and
' extension of the last used file. These are stored in the layout store under keys prefixed by the
' owning context's name. Filter items are created on first use and cached, so the filter and the
' item properties share the same instances. GetStreamType maps a file's extension to the text
' control's format type.
Imports cc.NorlaRix.Data
Imports TXTextControl

Namespace Control
	Public Class WordEditorFormats
		Dim mFileFilter As FileFilter
		Dim mRtfFilterItem As FilterItem, mHtmFilterItem As FilterItem, mWordFilterItem As FilterItem, mWord97FilterItem As FilterItem,
			mPdfFilterItem As FilterItem, mTxtFilterItem As FilterItem
		Private Readonly Context As WordEditorContext
		Sub New(Context As WordEditorContext)
			Me.Context = Context
		End Sub
		Public Property FileFilter As FileFilter
			Set(value As FileFilter)
				mFileFilter = value
			End Set
			Get
				If mFileFilter Is Nothing Then
					mFileFilter = New FileFilter
					' Built once on first read, in this order: docx, doc, rtf, pdf, htm/html, txt,
					' then an all-files entry; assigning a filter replaces it entirely.
					mFileFilter.Add(WordFilterItem)
					mFileFilter.Add(Word97FilterItem)
					mFileFilter.Add(RtfFilterItem)
					mFileFilter.Add(PdfFilterItem)
					mFileFilter.Add(HtmFilterItem)
					mFileFilter.Add(TxtFilterItem)
					mFileFilter.AddAllFilesItem()
				End If
				Return mFileFilter
			End Get
		End Property
		Public ReadOnly Property RtfFilterItem As FilterItem
			Get
				If mRtfFilterItem Is Nothing Then mRtfFilterItem = New FilterItem("RTF - Rich Text Format", "rtf")
				Return mRtfFilterItem
			End Get
		End Property
		Public ReadOnly Property HtmFilterItem As FilterItem
			Get
				If mHtmFilterItem Is Nothing Then mHtmFilterItem = New FilterItem("HTML - Html Website", "htm, html")
				Return mHtmFilterItem
			End Get
		End Property
		Public ReadOnly Property WordFilterItem As FilterItem
			Get
				If mWordFilterItem Is Nothing Then mWordFilterItem = New FilterItem("Microsoft Word", "docx")
				Return mWordFilterItem
			End Get
		End Property
		Public ReadOnly Property Word97FilterItem As FilterItem
			Get
				If mWord97FilterItem Is Nothing Then mWord97FilterItem = New FilterItem("Microsoft Word 97-2003", "doc")
				Return mWord97FilterItem
			End Get
		End Property
		Public ReadOnly Property PdfFilterItem As FilterItem
			Get
				If mPdfFilterItem Is Nothing Then mPdfFilterItem = New FilterItem("Adobe PDF", "Pdf")
				Return mPdfFilterItem
			End Get
		End Property
		Public ReadOnly Property TxtFilterItem As FilterItem
			Get
				If mTxtFilterItem Is Nothing Then mTxtFilterItem = New FilterItem("Txt - Plain text", "Txt")
				Return mTxtFilterItem
			End Get
		End Property
		'---
		Public Property DefaultDir As Dir
			Get
				Return cc.My.LayoutMaster.DefaultDirValue(Context.LayoutKeyOf("Dir"))
			End Get
			Set(value As Dir)
				' A Nothing directory is ignored, so a missing value never clears the stored one.
				If value IsNot Nothing Then cc.My.LayoutMaster.DefaultDirValue(Context.LayoutKeyOf("Dir")) = value
			End Set
		End Property
		Public Property DefaultFileName As String
			Get
				Dim FileName As String = cc.My.LayoutMaster.TextValue(Context.LayoutKeyOf("FileName"))
				' When no name was saved, the context's print job text is suggested as the file
				' name.
				If FileName = String.Empty Then
					FileName = Context.PrintJobText
				Else
				End If
				Return FileName
			End Get
			Set(value As String)
				' Non-empty strings compare greater than String.Empty, while Nothing compares
				' equal to it. Empty and Nothing values are therefore not stored, and the previous
				' name is kept.
				If value > String.Empty Then cc.My.LayoutMaster.TextValue(Context.LayoutKeyOf("FileName")) = value
			End Set
		End Property
		Public Property DefaultFileExt As String
			Get
				Dim FileExt As String = cc.My.LayoutMaster.TextValue(Context.LayoutKeyOf("FileExt"))
				If FileExt = String.Empty Then
					' Falls back to the all-files pattern when no extension has been remembered.
					FileExt = "*.*"
				Else
				End If
				Return FileExt
			End Get
			Set(value As String)
				If value > String.Empty Then cc.My.LayoutMaster.TextValue(Context.LayoutKeyOf("FileExt")) = value
			End Set
		End Property
		'---
		Public Sub SetDefaultVals(File As File)
			' Each setter skips empty input, so a file without an extension keeps the previously
			' stored extension.
			If File Is Nothing Then Exit Sub
			DefaultDir = File.Dir
			DefaultFileName = File.Name
			DefaultFileExt = File.Ext
		End Sub
		Public Function GetStreamType(File As File) As StreamType
			' Lower-casing makes the match case-insensitive, so "PDF" or "Pdf" both give AdobePDF;
			' "docm" is mapped to the same format as "docx".
			Select Case File.Ext.ToLower
				Case "docx", "docm"
					Return StreamType.WordprocessingML
				Case "doc"
					Return StreamType.MSWord
				Case "rtf"
					Return StreamType.RichTextFormat
				Case "pdf"
					Return StreamType.AdobePDF
				Case "htm", "html"
					Return StreamType.HTMLFormat
				Case "txt"
					Return StreamType.PlainText
				Case Else
					' An extension not listed returns the StreamType default value instead of
					' raising an error.
					Return Nothing
			End Select
		End Function
	End Class
End Namespace
