' Keeps one license key per component type in a shared Hashtable that each subclass fills through
' LicenseKey. Once a check succeeds, the shared IsValidated flag makes later Validate calls return
' True.
Imports System.Collections

Namespace cc.NorlaRix.License
    Public MustInherit Class Licenser(Of Component)

        Private Shared IsValidated As Boolean
        Public Shared WriteOnly Property LicenseKey() As String
            Set(ByVal Value As String)
                Keys(GetType(Component).ToString) = Value
            End Set
        End Property

        Private Shared Keys As New Hashtable
        Protected Shared Function Validate(ByVal LicenseKey As String) As Boolean

            If IsValidated Then Return True

            Try
                ' If no key was set, the lookup gives Nothing and Equals throws; the catch leaves
                ' IsValidated False.
                IsValidated = Keys(GetType(Component).ToString).Equals(LicenseKey)
            Catch ex As Exception
            End Try

            Return IsValidated

        End Function
    End Class
End Namespace
