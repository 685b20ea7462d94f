' Declares a formatter that maps a string to a string, and an interface for objects with
' read-write text.
Option Explicit On
Option Strict On

Namespace NorlaRix.Text
    Public Interface IStringFormatter
        Function Format(ByVal Text As String) As String
    End Interface

    Public Interface ITextPropertyObject
        Property Text() As String
    End Interface

End Namespace
