' Stand-in for IIS (Debian's xsp4 4.2 doesn't start on Mono 6.8: it needs TLS types that Mono.Security no
' longer has). Runs the ASP.NET application in a folder, e.g. 012's WebService.asmx with its Web.config and
' bin/, on http://127.0.0.1:<port>/ through Mono's own System.Web: ApplicationHost makes the application's
' domain, HttpListener takes the requests, HttpRuntime answers them.
'   mono WebServiceHost.exe <folder> <port>
' The folder's bin/ must hold WebServiceHost.exe too (the application's domain loads the host from there).
' Started and stopped by tools/servers.sh.
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

Module Program

    Sub Main(args As String())
        Dim Root As String = Path.GetFullPath(args(0))
        Dim Port As String = If(args.Length > 1, args(1), "8012")
        Dim Host = CType(ApplicationHost.CreateApplicationHost(GetType(Host), "/", Root), Host)
        Dim Listener As New HttpListener()
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Console.WriteLine("web service host on http://127.0.0.1:" & Port & "/ for " & Root)
        Do
            Dim Context = Listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Answer(Host, Context))
        Loop
    End Sub

    Private Sub Answer(Host As Host, Context As HttpListenerContext)
        Try
            Dim Request = Context.Request
            Dim Body As New MemoryStream()
            Request.InputStream.CopyTo(Body)
            Dim Headers As New List(Of String())
            For Each Name As String In Request.Headers
                Headers.Add({Name, Request.Headers(Name)})
            Next
            Dim Reply = Host.Process(Request.HttpMethod, Request.Url.AbsolutePath, Request.Url.Query.TrimStart("?"c), Headers.ToArray(), Body.ToArray())
            Context.Response.StatusCode = If(Reply.Status = 0, 200, Reply.Status)
            For Each Header In Reply.Headers
                If Header(0).Equals("Content-Type", StringComparison.OrdinalIgnoreCase) Then
                    Context.Response.ContentType = Header(1)
                ElseIf Not Header(0).Equals("Content-Length", StringComparison.OrdinalIgnoreCase) Then
                    Try
                        Context.Response.Headers.Add(Header(0), Header(1))
                    Catch
                    End Try
                End If
            Next
            Context.Response.OutputStream.Write(Reply.Body, 0, Reply.Body.Length)
            Context.Response.Close()
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            Try
                Context.Response.StatusCode = 500
                Context.Response.Close()
            Catch
            End Try
        End Try
    End Sub

End Module

''' <summary>
''' An HTTP answer, carried back from the application's domain.
''' </summary>
<Serializable>
Public Class Reply
    Public Status As Integer
    Public Headers As New List(Of String())
    Public Body As Byte() = {}
End Class

''' <summary>
''' Lives in the application's domain and hands each request to HttpRuntime.
''' </summary>
Public Class Host : Inherits MarshalByRefObject

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Function Process(Verb As String, Path As String, Query As String, Headers As String()(), Body As Byte()) As Reply
        Dim Request As New Request(Verb, Path, Query, Headers, Body)
        HttpRuntime.ProcessRequest(Request)
        Request.Done.WaitOne()
        Return Request.Reply
    End Function

End Class

''' <summary>
''' One request as HttpRuntime reads it (verb, headers, the whole body) and its answer as HttpRuntime writes it.
''' </summary>
Friend Class Request : Inherits SimpleWorkerRequest

    Private ReadOnly Verb As String
    Private ReadOnly Headers As String()()
    Private ReadOnly Body As Byte()
    Private ReadOnly Output As New MemoryStream()
    Public ReadOnly Reply As New Reply()
    Public ReadOnly Done As New ManualResetEvent(False)

    Public Sub New(Verb As String, Path As String, Query As String, Headers As String()(), Body As Byte())
        MyBase.New(Path.TrimStart("/"c), Query, TextWriter.Null)
        Me.Verb = Verb : Me.Headers = Headers : Me.Body = Body
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return Verb
    End Function
    Public Overrides Function GetKnownRequestHeader(Index As Integer) As String
        Return GetUnknownRequestHeader(GetKnownRequestHeaderName(Index))
    End Function
    Public Overrides Function GetUnknownRequestHeader(Name As String) As String
        For Each Header In Headers
            If Header(0).Equals(Name, StringComparison.OrdinalIgnoreCase) Then Return Header(1)
        Next
        Return Nothing
    End Function
    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return Body
    End Function
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function
    Public Overrides Function GetTotalEntityBodyLength() As Integer
        Return Body.Length
    End Function
    Public Overrides Function GetRemoteAddress() As String
        Return "127.0.0.1"
    End Function
    Public Overrides Sub SendStatus(StatusCode As Integer, StatusDescription As String)
        Reply.Status = StatusCode
    End Sub
    Public Overrides Sub SendKnownResponseHeader(Index As Integer, Value As String)
        Reply.Headers.Add({GetKnownResponseHeaderName(Index), Value})
    End Sub
    Public Overrides Sub SendUnknownResponseHeader(Name As String, Value As String)
        Reply.Headers.Add({Name, Value})
    End Sub
    Public Overrides Sub SendResponseFromMemory(Data As Byte(), Length As Integer)
        Output.Write(Data, 0, Length)
    End Sub
    Public Overrides Sub EndOfRequest()
        Reply.Body = Output.ToArray()
        Done.Set()
    End Sub

End Class
