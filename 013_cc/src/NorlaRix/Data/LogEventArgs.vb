' Event data for a log entry: a text and value pair, plus a public LogFile field that callers can
' fill in after construction.
Namespace NorlaRix.Data
Public Class LogEventArgs
    Inherits EventArgs
    Public Text As String
    Public Value As String
    Public LogFile As LogFile
    Public Sub New()
    End Sub
    Public Sub New(Text As String, Value As String)
        Me.Text = Text
        Me.Value = Value
    End Sub
End Class
End Namespace
