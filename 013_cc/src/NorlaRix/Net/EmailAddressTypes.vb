' Enumerates email address roles; Empty is first, so it is the zero default.
Option Explicit On
Option Strict On

Namespace NorlaRix.Net
    Public Enum EmailAddressTypes
        [Empty]
        [To]
        Cc
        Bcc
    End Enum
End Namespace
