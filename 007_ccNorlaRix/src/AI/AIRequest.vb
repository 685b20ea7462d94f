' Builds the optional part of a chat completion request. Callers set the public fields, then
' Complete copies onto an OpenAIRequest only the settings that are switched on by a flag or that
' hold a positive or non-empty value. Complete does not write the key, prompt or model name, so
' the caller fills model and messages itself.
Imports System.Net.Http
Imports System.Net.Http.Headers

Namespace AI

    Public Class AIRequest
        Friend ReadOnly apiKey As String
        'Default Values
        'Arguments are applicable or not
        Public ModelName As String = "gpt-3.5-turbo"
        Public Prompt As String
        Public MaxTokens As Integer
        Public IsTemperature As Boolean = True
        Public Temperature As Double = 0.5
        Public IsTopP As Boolean = False
        Public topP As Double = 1
        Public n As Integer = 0
        Public IsStream As Boolean = False
        Public AIStream As Boolean = False
        Public AiStop As String = String.Empty
        Public IsPresence_penalty As Boolean = False
        Public presence_penalty As Double
        Public IsFrequency_penalty As Boolean = False
        Public frequency_penalty As Double
        Public session_id As String

        Public Sub New(apiKey As String, Prompt As String)
            Me.apiKey = apiKey
            Me.Prompt = Prompt
            ' The field initializer runs before the constructor body, so every constructed
            ' instance ends up with this model name, not the default above.
            ModelName = "gpt-3.5-turbo-0613"
        End Sub

        Public Sub Complete(requestBody As OpenAIRequest)
            'check and fill arguments for choosen model
            If MaxTokens > 0 Then
                requestBody.max_tokens = MaxTokens
            End If

            If IsTemperature Then
                requestBody.temperature = Temperature
            End If

            If IsTopP Then
                requestBody.top_p = topP
            End If

            If n > 0 Then
                requestBody.n = n
            End If

            ' stream gets AIStream, not IsStream. With IsStream True and AIStream False, the
            ' request carries stream = False explicitly.
            If IsStream Then
                requestBody.stream = AIStream
            End If

            ' Any non-empty string compares greater than String.Empty, and VB treats Nothing as
            ' empty here, so only a real stop text is copied.
            If AiStop > String.Empty Then
                requestBody.stop = AiStop
            End If

            If IsPresence_penalty Then
                requestBody.presence_penalty = presence_penalty
            End If

            If IsFrequency_penalty Then
                requestBody.frequency_penalty = frequency_penalty
            End If
        End Sub

        ''' <summary>
        ''' Fills every optional setting, so a following Complete sets all of them. Temperature
        ''' stays 0.5 and top_p stays 1 from the field defaults.
        ''' </summary>
        Friend Sub SetTestValues()
            MaxTokens = 10
            IsTopP = True
            n = 2
            IsStream = True
            AiStop = "\n"
            IsPresence_penalty = True
            presence_penalty = 0.5
            IsFrequency_penalty = True
            frequency_penalty = 0.5
        End Sub

    End Class
End Namespace
