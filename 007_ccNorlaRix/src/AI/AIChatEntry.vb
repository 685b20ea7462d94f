Imports cc.NorlaRix.Data

Namespace AI
    ''' <summary>
    ''' A turn of the chat: the prompt sent, the answer read back, the model that answered.
    ''' </summary>
    Public Class AIChatEntry
        Public Prompt As String
        Public Response As String
        Public ModelName As String
        Public Time As Date

        Public Sub FromBox(Box As DataBox)
            Prompt = Box.TextValue("Prompt")
            Response = Box.TextValue("Response")
            ModelName = Box.TextValue("Model")
            Time = Box.DateValue("Time")
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.TextValue("Prompt") = Prompt
            Box.TextValue("Response") = Response
            Box.TextValue("Model") = ModelName
            Box.DateValue("Time") = Time
        End Sub
    End Class

    ''' <summary>
    ''' The chat, saved to AIChat.Xml by the context.
    ''' </summary>
    Public Class AIChatEntrys
        Inherits List(Of AIChatEntry)

        Public ReadOnly Context As Control.AITextControlContext
        Public IsChanged As Boolean

        Public Sub New(Context As Control.AITextControlContext)
            Me.Context = Context
        End Sub

        Public Sub FromBox(Box As DataBox)
            Clear()
            For Each B As DataBox In Box.Boxes
                Dim E As New AIChatEntry
                E.FromBox(B)
                Add(E)
            Next
            IsChanged = False
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.Boxes.Clear()
            For Each E As AIChatEntry In Me
                E.ToBox(Box.NewBox("AIChatEntry"))
            Next
        End Sub

        ''' <summary>
        ''' The messages of a request for Prompt: with the history, every earlier prompt and
        ''' answer go before it.
        ''' </summary>
        Public Function GetMessages(Prompt As String, IsIncludeHistory As Boolean) As List(Of Object)
            Dim Messages As New List(Of Object)
            If IsIncludeHistory Then
                For Each E As AIChatEntry In Me
                    Messages.Add(OpenAi.Message("user", E.Prompt))
                    Messages.Add(OpenAi.Message("assistant", E.Response))
                Next
            End If
            Messages.Add(OpenAi.Message("user", Prompt))
            Return Messages
        End Function
    End Class
End Namespace
