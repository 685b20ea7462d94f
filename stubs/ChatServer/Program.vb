' Stand-in for an OpenAI-style chat completions server, for tests and tries of 007 (no model behind it).
' Listens on http://127.0.0.1:<port>/ (first argument, default 8089) and answers
' POST /v1/chat/completions in the OpenAI response shape with a reply built from the request's messages:
' "Echo (<number of messages> messages): <last user message>". A missing or empty Bearer key gets HTTP 401,
' a body without a user message HTTP 400, any other path HTTP 404, each with an OpenAI-style error.
' Started and stopped by tools/servers.sh.
Module Program
    Private ReadOnly Json As New JavaScriptSerializer()

    Sub Main(args As String())
        Dim port = If(args.Length > 0, args(0), "8089")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("chat stand-in on http://127.0.0.1:" & port & "/v1/chat/completions")
        Do
            Dim context = listener.GetContext()
            Try
                Answer(context)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Try
                    Reply(context, 500, Fault(ex.Message, "server_error", Nothing))
                Catch
                End Try
            End Try
        Loop
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        Dim request = context.Request
        If request.HttpMethod <> "POST" OrElse request.Url.AbsolutePath.TrimEnd("/"c) <> "/v1/chat/completions" Then
            Reply(context, 404, Fault("Unknown request " & request.HttpMethod & " " & request.Url.AbsolutePath, "invalid_request_error", "unknown_url"))
            Return
        End If
        Dim auth = If(request.Headers("Authorization"), "")
        Dim key = If(auth.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase), auth.Substring(7).Trim(), "")
        If key = "" Then
            Reply(context, 401, Fault("No API key provided: send it as 'Authorization: Bearer <key>'.", "invalid_request_error", "invalid_api_key"))
            Return
        End If

        Dim body As Dictionary(Of String, Object) = Nothing
        Using reader As New IO.StreamReader(request.InputStream, System.Text.Encoding.UTF8)
            Try
                body = TryCast(Json.DeserializeObject(reader.ReadToEnd()), Dictionary(Of String, Object))
            Catch ex As ArgumentException
            End Try
        End Using
        Dim messages = If(body IsNot Nothing AndAlso body.ContainsKey("messages"), TryCast(body("messages"), Object()), Nothing)
        Dim lastUser = If(messages, {}).OfType(Of Dictionary(Of String, Object)).
            LastOrDefault(Function(m) m.ContainsKey("role") AndAlso CStr(m("role")) = "user" AndAlso m.ContainsKey("content"))
        If lastUser Is Nothing Then
            Reply(context, 400, Fault("The request body must be JSON with 'messages' holding a user message.", "invalid_request_error", Nothing))
            Return
        End If

        Dim content = "Echo (" & messages.Length & " messages): " & CStr(lastUser("content"))
        Dim count = If(body.ContainsKey("n") AndAlso CInt(body("n")) > 1, CInt(body("n")), 1)
        Dim promptTokens = messages.OfType(Of Dictionary(Of String, Object)).Sum(Function(m) Words(If(m.ContainsKey("content"), CStr(m("content")), "")))
        Reply(context, 200, New Dictionary(Of String, Object) From {
            {"id", "chatcmpl-" & Guid.NewGuid().ToString("N")},
            {"object", "chat.completion"},
            {"created", CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds)},
            {"model", If(body.ContainsKey("model"), CStr(body("model")), "")},
            {"choices", Enumerable.Range(0, count).Select(Function(i) New Dictionary(Of String, Object) From {
                {"index", i},
                {"message", New Dictionary(Of String, Object) From {{"role", "assistant"}, {"content", content}}},
                {"finish_reason", "stop"}}).ToArray()},
            {"usage", New Dictionary(Of String, Object) From {
                {"prompt_tokens", promptTokens}, {"completion_tokens", Words(content) * count},
                {"total_tokens", promptTokens + Words(content) * count}}}})
    End Sub

    Private Function Words(text As String) As Integer
        Return text.Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    Private Function Fault(message As String, type As String, code As String) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"error", New Dictionary(Of String, Object) From {
            {"message", message}, {"type", type}, {"param", Nothing}, {"code", code}}}}
    End Function

    Private Sub Reply(context As HttpListenerContext, status As Integer, answer As Object)
        Dim bytes = System.Text.Encoding.UTF8.GetBytes(Json.Serialize(answer))
        context.Response.StatusCode = status
        context.Response.ContentType = "application/json; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
