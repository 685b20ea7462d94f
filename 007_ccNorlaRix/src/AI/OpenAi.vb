Imports System.Net.Http
Imports System.Web.Script.Serialization

Namespace AI
    ''' <summary>
    ''' Sends an AIRequest to an OpenAI-style chat completions endpoint ("BaseUrl/chat/completions",
    ''' Bearer key) and reads the answer back. The base URL is the layout setting "OpenAI.BaseUrl"
    ''' (the OpenAI API unless set), the key the crypted layout setting named by the context's
    ''' ApiId.
    ''' </summary>
    Public Module OpenAi
        Public Const DefaultBaseUrl As String = "https://api.openai.com/v1"

        ''' <summary>
        ''' The model of the last answer; before the first one, the model that a request asks for.
        ''' </summary>
        Public Property AIModelName As String = New AIRequest(Nothing, Nothing).ModelName

        Public Property BaseUrl As String
            Get
                Return cc.My.LayoutMaster.TextValue("OpenAI.BaseUrl", DefaultBaseUrl)
            End Get
            Set(value As String)
                cc.My.LayoutMaster.TextValue("OpenAI.BaseUrl") = value
            End Set
        End Property

        Public Property ApiKey(Context As Control.AITextControlContext) As String
            Get
                Return cc.My.LayoutMaster.CryptedValue(Context.ApiId)
            End Get
            Set(value As String)
                ' an empty key is kept as it is: there is nothing to encrypt
                If value > String.Empty Then cc.My.LayoutMaster.CryptedValue(Context.ApiId) = value Else cc.My.LayoutMaster.TextValue(Context.ApiId) = String.Empty
            End Set
        End Property

        Public Function Message(Role As String, Content As String) As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object) From {{"role", Role}, {"content", Content}}
        End Function

        ''' <summary>
        ''' A request for the last of Messages with the context's key and temperature.
        ''' </summary>
        Public Function NewRequest(Context As Control.AITextControlContext, Messages As List(Of Object)) As AIRequest
            Dim Request As New AIRequest(ApiKey(Context), CStr(DirectCast(Messages.Last, Dictionary(Of String, Object))("content")))
            Request.Temperature = Context.AISettings.Temperature
            Return Request
        End Function

        ''' <summary>
        ''' The JSON body: the request's model and settings and the messages.
        ''' </summary>
        Public Function GetRequestBody(Request As AIRequest, Messages As List(Of Object)) As String
            Dim Body As New OpenAIRequest With {.model = Request.ModelName, .messages = Messages.ToArray}
            Request.Complete(Body)
            Return New JavaScriptSerializer().Serialize(Body.ToDictionary())
        End Function

        ''' <summary>
        ''' Posts the request and returns the first answer; AIModelName becomes the answering model.
        ''' A refused request throws with the server's message.
        ''' </summary>
        Public Function Send(Request As AIRequest, Messages As List(Of Object)) As String
            Using Client As New HttpClient()
                Client.Timeout = TimeSpan.FromMinutes(2)
                Dim Post As New HttpRequestMessage(HttpMethod.Post, BaseUrl.TrimEnd("/"c) & "/chat/completions")
                Post.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", Request.apiKey)
                Post.Content = New StringContent(GetRequestBody(Request, Messages), System.Text.Encoding.UTF8, "application/json")
                Dim Answer As HttpResponseMessage = Client.SendAsync(Post).Result
                Dim Json = DirectCast(New JavaScriptSerializer().DeserializeObject(Answer.Content.ReadAsStringAsync().Result), Dictionary(Of String, Object))
                If Not Answer.IsSuccessStatusCode Then
                    Dim Fault = TryCast(Json("error"), Dictionary(Of String, Object))
                    Throw New HttpRequestException(CInt(Answer.StatusCode) & " " & If(Fault Is Nothing, Answer.ReasonPhrase, CStr(Fault("message"))))
                End If
                If Json.ContainsKey("model") Then AIModelName = CStr(Json("model"))
                Dim Choice = DirectCast(DirectCast(Json("choices"), Object())(0), Dictionary(Of String, Object))
                Return CStr(DirectCast(Choice("message"), Dictionary(Of String, Object))("content"))
            End Using
        End Function
    End Module
End Namespace
