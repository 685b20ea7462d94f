' Validate takes no arguments and passes a fixed identifier string to the generic base class's
' Validate.
Option Explicit On
Option Strict On
Imports cc.NorlaRix.License.Server

Public Class Licenser
    Inherits Licenser(Of Licenser)

    Public Shared Shadows Function Validate() As Boolean
        Return Licenser(Of Licenser).Validate("00000000-0000-0000-0000-000000000000")
    End Function

End Class
