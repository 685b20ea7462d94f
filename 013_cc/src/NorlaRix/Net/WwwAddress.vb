' Holds a web address string, creates a System.Uri from it on demand, and checks the string's
' shape for a plausible host-like form.
Option Compare Text

Namespace NorlaRix.Net

Public Class WwwAddress
    Public ReadOnly Address As String
    Private mUri As Global.System.Uri

    Public Sub New(ByVal Address As String)
        Me.Address = Address
    End Sub

    Public ReadOnly Property Uri As Global.System.Uri
        Get
            ' Parsed on first access and cached. A relative or malformed string throws
            ' UriFormatException here.
            If mUri Is Nothing Then mUri = New Global.System.Uri(Address)
            Return mUri
        End Get
    End Property

    ''' <summary>
    ''' Requires no space, no '@', a last '.' after the first character, and two or more characters
    ''' after it. For "x.com", 1&lt;3 gives True.
    ''' </summary>
    Public Shared Function IsWwwAddress(ByVal Value As String) As Boolean
        Value = Value.Trim
        If Value <> "" Then
            If Value.IndexOf(" ") < 0 Then
                If Value.IndexOf("@") < 0 Then
                    Dim I As Integer = Value.LastIndexOf(".")
                    If I > 0 Then
                        Return I < Value.Length - 2
                    End If
                End If
            End If
        End If
    End Function

    Public Function Validate() As Boolean
        If Address = "" Then
            Return True
        Else
            Return IsWwwAddress(Address)
        End If
    End Function

End Class
End Namespace
