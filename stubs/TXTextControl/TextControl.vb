' Stand-in for TX Text Control, written for this code base: the TextControl and its enums as
' 014_ccNorlaRix uses them, over a WinForms RichTextBox. RTF and plain text are loaded and saved;
' Word, PDF and HTML are refused with a NotSupportedException.

Namespace TXTextControl

    ''' <summary>Same numbers as Text.WordDataFormats (014), so the one converts to the other.</summary>
    Public Enum StreamType
        PlainAnsiText = 1
        HTMLFormat = 4
        RichTextFormat = 8
        PlainText = 16
        MSWord = 64
        AdobePDF = 512
        WordprocessingML = 1024
        AdobePDFA = 2048
    End Enum

    ''' <summary>Only stored: a RichTextBox shows no pages.</summary>
    Public Enum ViewMode
        Normal
        PageViewNoMargin
    End Enum

    Public Enum ClipboardFormat
        Text
    End Enum

    ''' <summary>Only stored: the settings a document is loaded or saved with.</summary>
    Public Class LoadSettings
    End Class

    Public Class SaveSettings
    End Class

    Public Class Selection
        Private ReadOnly Owner As TextControl

        Friend Sub New(ByVal Owner As TextControl)
            Me.Owner = Owner
        End Sub

        Public Property Text As String
            Get
                Return Owner.SelectedText
            End Get
            Set(ByVal value As String)
                Owner.SelectedText = value
            End Set
        End Property

        Public Property Start As Integer
            Get
                Return Owner.SelectionStart
            End Get
            Set(ByVal value As Integer)
                Owner.SelectionStart = value
            End Set
        End Property

        Public Property Length As Integer
            Get
                Return Owner.SelectionLength
            End Get
            Set(ByVal value As Integer)
                Owner.SelectionLength = value
            End Set
        End Property
    End Class

    ''' <summary>The caret: its place in the text, and line and column (1-based) where it was read.</summary>
    Public Class InputPosition
        Public ReadOnly Property TextPosition As Integer
        Public ReadOnly Property Line As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(ByVal TextPosition As Integer)
            Me.TextPosition = TextPosition
        End Sub

        Friend Sub New(ByVal TextPosition As Integer, ByVal Line As Integer, ByVal Column As Integer)
            Me.TextPosition = TextPosition
            Me.Line = Line
            Me.Column = Column
        End Sub
    End Class

    Public Class TextControl
        Inherits RichTextBox

        Private ReadOnly mSelection As Selection
        Private mButtonBar As ButtonBar
        Private mStatusBar As StatusBar
        Private Shared ReadOnly RtfEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

        Public Sub New()
            mSelection = New Selection(Me)
            HideSelection = False
            AcceptsTab = True
        End Sub

        Public ReadOnly Property Selection As Selection
            Get
                Return mSelection
            End Get
        End Property

        Public Property ViewMode As ViewMode

        ''' <summary>The last \par before the closing brace ends the last line in RichEdit's RTF (also
        ''' in what Mono's RichTextBox writes), but Mono reads it as one more line break: it is left out.</summary>
        Public Shadows Property Rtf As String
            Get
                Return MyBase.Rtf
            End Get
            Set(ByVal value As String)
                Dim i As Integer = If(value, "").LastIndexOf("\par")
                If i >= 0 AndAlso value.Substring(i + 4).Trim(ChrW(0), " "c, ChrW(13), ChrW(10)) = "}" Then value = value.Remove(i, 4)
                MyBase.Rtf = value
            End Set
        End Property

        Public Property RulerBar As RulerBar
        Public Property VerticalRulerBar As RulerBar

        ''' <summary>Its buttons then format this control's selection.</summary>
        Public Property ButtonBar As ButtonBar
            Get
                Return mButtonBar
            End Get
            Set(ByVal value As ButtonBar)
                mButtonBar = value
                If value IsNot Nothing Then value.TextControl = Me
            End Set
        End Property

        ''' <summary>It then shows this control's caret position.</summary>
        Public Property StatusBar As StatusBar
            Get
                Return mStatusBar
            End Get
            Set(ByVal value As StatusBar)
                mStatusBar = value
                If value IsNot Nothing Then value.ShowPosition(InputPosition)
            End Set
        End Property

        Public Property InputPosition As InputPosition
            Get
                Dim Line As Integer = GetLineFromCharIndex(SelectionStart)
                Return New InputPosition(SelectionStart, Line + 1, SelectionStart - GetFirstCharIndexFromLine(Line) + 1)
            End Get
            Set(ByVal value As InputPosition)
                If value Is Nothing Then Exit Property
                [Select](Math.Min(value.TextPosition, TextLength), 0)
                ScrollToCaret()
            End Set
        End Property

        ''' <summary>Mono's RichTextBox loses the formatting of what it held before its window is made: it
        ''' is put back, without a change event.</summary>
        Protected Overrides Sub CreateHandle()
            Dim Kept As String = If(TextLength > 0, MyBase.Rtf, Nothing), WasModified As Boolean = Modified
            MyBase.CreateHandle()
            If Kept Is Nothing Then Exit Sub
            IsRestoring = True
            Rtf = Kept
            Modified = WasModified
            IsRestoring = False
        End Sub
        Private IsRestoring As Boolean

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If Not IsRestoring Then MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            MyBase.OnSelectionChanged(e)
            If mButtonBar IsNot Nothing Then mButtonBar.ShowSelection()
            If mStatusBar IsNot Nothing Then mStatusBar.ShowPosition(InputPosition)
        End Sub

        ''' <summary>ClipboardFormat.Text pastes the clipboard's text without formatting.</summary>
        Public Overloads Sub Paste(ByVal Format As ClipboardFormat)
            If Clipboard.ContainsText Then SelectedText = Clipboard.GetText
        End Sub

#Region "Load and Save"
        Public Overloads Sub Load(ByVal FileName As String, ByVal StreamType As StreamType)
            Load(File.ReadAllBytes(FileName), StreamType)
        End Sub

        Public Overloads Sub Load(ByVal Data As Byte(), ByVal StreamType As StreamType)
            Select Case StreamType
                Case StreamType.RichTextFormat
                    Rtf = RtfEncoding.GetString(Data)
                Case StreamType.PlainText, StreamType.PlainAnsiText
                    Using Reader As New StreamReader(New MemoryStream(Data), TextEncoding(StreamType), True)
                        Text = Reader.ReadToEnd.Replace(vbCrLf, vbLf)
                    End Using
                Case Else
                    Throw Refused(StreamType)
            End Select
            Modified = False
        End Sub

        Public Overloads Sub Save(ByVal FileName As String, ByVal StreamType As StreamType)
            Dim Data As Byte() = Nothing
            Save(Data, StreamType)
            File.WriteAllBytes(FileName, Data)
        End Sub

        Public Overloads Sub Save(ByRef Data As Byte(), ByVal StreamType As StreamType)
            Select Case StreamType
                Case StreamType.RichTextFormat
                    Data = RtfEncoding.GetBytes(Rtf)
                Case StreamType.PlainText, StreamType.PlainAnsiText
                    Dim Encoding As System.Text.Encoding = TextEncoding(StreamType)
                    Data = Encoding.GetPreamble.Concat(Encoding.GetBytes(Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))).ToArray
                Case Else
                    Throw Refused(StreamType)
            End Select
        End Sub

        Private Shared Function TextEncoding(ByVal StreamType As StreamType) As System.Text.Encoding
            If StreamType = StreamType.PlainAnsiText Then Return System.Text.Encoding.Default
            Return System.Text.Encoding.UTF8
        End Function

        Private Shared Function Refused(ByVal StreamType As StreamType) As Exception
            Return New NotSupportedException("The format " & StreamType.ToString & " can't be read or written here: only RTF and plain text can.")
        End Function
#End Region
    End Class

End Namespace
