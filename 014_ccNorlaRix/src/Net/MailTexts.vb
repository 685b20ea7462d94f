Namespace Net
''' <summary>
''' The subject and body of a mail in each language, one MailText a language.
''' </summary>
Public Class MailTexts
    Inherits List(Of MailText)

    ''' <summary>
    ''' The text of Language; one is added when none is there yet.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(Language As cc.World.LanguageIds) As MailText
        Get
            For Each entry In Me
                If entry.Language = Language Then Return entry
            Next
            Dim Value As New MailText(Language)
            Add(Value)
            Return Value
        End Get
    End Property

    Public Sub FromBox(Box As NorlaRix.Data.DataBox)
        Clear()
        For Each TextBox As NorlaRix.Data.DataBox In Box.Boxes
            Dim Value As New MailText
            Value.FromBox(TextBox)
            Add(Value)
        Next
    End Sub

    Public Sub ToBox(Box As NorlaRix.Data.DataBox)
        For i As Integer = 0 To Count - 1
            Me(i).ToBox(Box.Box("MailText" & i))
        Next
    End Sub
End Class
End Namespace
