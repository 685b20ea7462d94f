' Builds delimited text by appending a value to a ByRef string, which is updated in place and also
' returned. Empty values are skipped, and an empty or Nothing target simply takes the value.
Option Compare Text
Imports System

Public Class Add

#Region "Text"

   Public Shared Function CommaValue(ByRef Text As String, Value As String) As String
      If Text = "" Then
         Text = Value
      ElseIf Value > "" Then
         Text &= ", " & Value
      End If
      Return Text
   End Function

   Public Shared Sub Value(ByRef Text As String, Value As String, Separator As String)
      If Text = "" Then
         Text = Value
      ElseIf Value > "" Then
         Text &= Separator & Value
      End If
   End Sub

   Public Shared Function CsvValue(ByRef Text As String, Value As String) As String
      ' A value containing a semicolon is wrapped in double quotes so it stays one field, e.g. a;b
      ' becomes "a;b". It is left as it is if it already starts or ends with a quote.
      If Value > String.Empty AndAlso Value.IndexOf(";") >= 0 Then
         Dim c As Char = """"c
         If Not Value.StartsWith(c) Then
            If Not Value.EndsWith(c) Then
               Value = c & Value & c
            End If
         End If
      End If
      If Text = "" Then
         Text = Value
      ElseIf Value > "" Then
         Text &= ";" & Value
      End If
      Return Text
   End Function

   Public Shared Function Brackets(ByRef Text As String) As String
      Return "(" & Text & ")"
   End Function

#End Region

End Class
