Namespace NorlaRix.Text
''' <summary>
''' Reads RTF through a RichTextBox and gives its plain text.
''' </summary>
Public Class RtfConverter

    Private ReadOnly Rtf As String

    Public Sub New(ByVal Rtf As String)
        Me.Rtf = Rtf
    End Sub

    Public Function ToPlainText() As String
        Using Box As New System.Windows.Forms.RichTextBox
            Box.Rtf = Rtf
            Return Box.Text
        End Using
    End Function

End Class
End Namespace
