' Describes files exchanged through a web service. WebFileId carries a file's name, length and
' last time, and WebFile pairs such an id with the file's bytes and an error text. Both types can
' be built empty, from raw values or from a File. Building a WebFile from a File copies its bytes
' and metadata through a WebFileId built from the same File. The XmlType attributes place both
' types in a fixed XML namespace for serialization.
Imports cc.NorlaRix.Helper
Imports cc.NorlaRix.Data
Imports System.Web.Services

Namespace cc.NorlaRix.Remoting.Web

    Public Class WebFileIds : Inherits List(Of WebFileId)

    End Class

    <WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1, Name:="IWebService")> _
    <System.Xml.Serialization.XmlType([Namespace]:="http://Update.jalmeto.it")> _
    Public Class WebFileId : Inherits MarshalByRefObject

        ''' <summary>
        ''' A public parameterless constructor lets XML serialization create instances before
        ''' filling the properties.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal Id As String, ByVal Length As Integer, ByVal Time As Date)
            Me.Id = Id : Me.Length = Length : Me.Time = Time
        End Sub
        Public Sub New(ByVal File As File)
            Take(File)
        End Sub

        ''' <summary>
        ''' Copies the name, length and last time from the file.
        ''' </summary>
        Private Sub Take(ByVal File As File)
            Id = File.Name
            Length = File.Length
            Time = File.LastTime
        End Sub

        Public Property Id() As String
        Public Property Length() As Integer
        Public Property Time() As Date

    End Class

    <WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1, Name:="IWebService")>
    <System.Xml.Serialization.XmlType([Namespace]:="http://Update.jalmeto.it")>
    Public Class WebFile : Inherits MarshalByRefObject

        Public Sub New()
        End Sub
        Public Sub New(ByVal Id As String, ByVal Length As Integer, ByVal Time As Date)
            Me.Id = New WebFileId(Id, Length, Time)
        End Sub
        Public Sub New(ByVal WebFileId As WebFileId)
            Id = WebFileId
        End Sub
        Public Sub New(ByVal File As File)
            Take(File)
        End Sub

        ''' <summary>
        ''' The id and the content come from the same File, so Length matches the bytes copied from
        ''' File.Binary.
        ''' </summary>
        Private Sub Take(ByVal File As File)
            Id = New WebFileId(File)
            Content = File.Binary
        End Sub

        Public Property Content() As Byte()
        ''' <summary>
        ''' Err holds error text to return in place of content.
        ''' </summary>
        Public Property Err() As String
        Public Property Id() As WebFileId

    End Class

End Namespace
