' Holds the chat request payload as nullable properties and turns it into a name-to-value
' dictionary. The dictionary holds only the members that were set, so unset options are left out
' of anything built from it.
Imports System.Collections.Generic

Namespace AI
    ''' <summary>
    ''' https://platform.openai.com/docs/api-reference/chat
    ''' OpenAIDotNet.Models\OpenAIDotNet.Chat.Models\OpenAIDotNet.Chat.ChatRequest.cs
    ''' </summary>
    Public Class OpenAIRequest
        Public Property model As String
        Public Property messages As Object()
        Public Property max_tokens As Integer?
        Public Property temperature As Double?
        Public Property top_p As Double?
        Public Property n As Integer?
        Public Property stream As Boolean?
        Public Property logprobs As Integer?
        Public Property [stop] As String
        Public Property presence_penalty As Double? = Nothing
        Public Property frequency_penalty As Double? = Nothing
        Public Property session_id As String

        ''' <summary>
        ''' Keys come from NameOf, so they match the property names exactly, with the brackets of
        ''' [stop] dropped. For example, if only model "gpt-3.5-turbo-0613" and max_tokens 10 are
        ''' set, the result has two entries. Null or empty strings and an empty messages array are
        ''' skipped.
        ''' </summary>
        Public Function ToDictionary() As Dictionary(Of String, Object)
            Dim result = New Dictionary(Of String, Object)()

            If Not String.IsNullOrEmpty(model) Then result.Add(NameOf(model), model)
            If messages IsNot Nothing AndAlso messages.Length > 0 Then result.Add(NameOf(messages), messages)
            If max_tokens.HasValue Then result.Add(NameOf(max_tokens), max_tokens.Value)
            ' Boxing a Double? that has a value yields a plain Double, so this entry is the same
            ' as one built from .Value.
            If temperature.HasValue Then result.Add(NameOf(temperature), temperature)
            If top_p.HasValue Then result.Add(NameOf(top_p), top_p)
            If n.HasValue Then result.Add(NameOf(n), n.Value)
            If stream.HasValue Then result.Add(NameOf(stream), stream.Value)
            If logprobs.HasValue Then result.Add(NameOf(logprobs), logprobs.Value)
            If Not String.IsNullOrEmpty([stop]) Then result.Add(NameOf([stop]), [stop])
            If presence_penalty.HasValue Then result.Add(NameOf(presence_penalty), presence_penalty.Value)
            If frequency_penalty.HasValue Then result.Add(NameOf(frequency_penalty), frequency_penalty.Value)
            If Not String.IsNullOrEmpty(session_id) Then result.Add(NameOf(session_id), session_id)

            Return result
        End Function
    End Class
End Namespace
