' Event data for messages and for named info values, each with a Before variant that adds a public
' Cancel flag. The message constructors take Title before Text. The info constructors accept Name
' as a String but store it in an Object field.
Namespace NorlaRix
Public Class MsgEventArgs
    Inherits EventArgs
    Public Text As String
    Public Title As String
    Public Style As Microsoft.VisualBasic.MsgBoxStyle
    Public Sub New(Title As String, Text As String, Style As Microsoft.VisualBasic.MsgBoxStyle)
        Me.Text = Text
        Me.Style = Style
        Me.Title = Title
    End Sub
End Class

Public Class MsgBeforeEventArgs
    Inherits MsgEventArgs
    Public Cancel As Boolean
    Public Sub New(Title As String, Text As String, Style As Microsoft.VisualBasic.MsgBoxStyle)
        MyBase.New(Title, Text, Style)
    End Sub
End Class
Public Class InfoEventArgs
    Inherits EventArgs
    Public Value As Object
    Public Name As Object
    Public Sub New(Name As String, Value As Object)
        Me.Name = Name
        Me.Value = Value
    End Sub
End Class
Public Class InfoBeforeEventArgs
    Inherits InfoEventArgs
    Public Cancel As Boolean
    Public Sub New(Name As String, Value As Object)
        MyBase.New(Name, Value)
    End Sub
End Class
End Namespace
