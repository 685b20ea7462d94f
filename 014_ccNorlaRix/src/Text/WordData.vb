Namespace Text
''' <summary>
''' A document on its way into or out of a word editor: its Format and its content, a string, a
''' stream or a file (ContentType says which). GetData writes the editor's text into the content
''' that is set, in Format; with none set, into Value.
''' </summary>
Public Class WordData
    Public Format As WordDataFormats
    Friend ContentType As WordDataContentTypes
    Private mValue As String
    Private mStream As IO.Stream
    Private mFile As Data.File

    Public Sub New()
    End Sub
    Public Sub New(Value As String, Format As WordDataFormats)
        Me.Value = Value
        Me.Format = Format
    End Sub
    Public Sub New(Stream As IO.Stream, Format As WordDataFormats)
        Me.Stream = Stream
        Me.Format = Format
    End Sub
    Public Sub New(File As Data.File, Format As WordDataFormats)
        Me.File = File
        Me.Format = Format
    End Sub

    Public Property Value As String
        Get
            Return mValue
        End Get
        Set(value As String)
            mValue = value
            ContentType = WordDataContentTypes.String
        End Set
    End Property
    Public Property Stream As IO.Stream
        Get
            Return mStream
        End Get
        Set(value As IO.Stream)
            mStream = value
            ContentType = WordDataContentTypes.Stream
        End Set
    End Property
    Public Property File As Data.File
        Get
            Return mFile
        End Get
        Set(value As Data.File)
            mFile = value
            ContentType = WordDataContentTypes.File
        End Set
    End Property
End Class
End Namespace
