' Keeps one license key per component type, set through LicenseKey. Derived classes check a
' supplied key against it with Validate, which pauses half a second and throws when the keys
' differ or none was set.
Namespace NorlaRix.License

    ''' <summary>
    ''' Blocks functions without a valid developer license.
    ''' </summary>
    Public MustInherit Class Licenser(Of Component)

        ''' <summary>
        ''' Shared fields of a generic class exist once per constructed type, so each Component type
        ''' is validated once. After a success, Validate returns True without comparing again.
        ''' </summary>
        Private Shared IsValidated As Boolean
        Private Shared Keys As New Hashtable

        Public Shared WriteOnly Property LicenseKey() As String
            Set(ByVal Value As String)
                Keys(GetType(Component).ToString) = Value
            End Set
        End Property

        Protected Shared Function Validate(ByVal LicenseKey As String) As Boolean
            If Not IsValidated Then
                Try
                    ' With no stored key the lookup gives Nothing and Equals throws; the empty
                    ' Catch turns that into a mismatch.
                    IsValidated = Keys(GetType(Component).ToString).Equals(LicenseKey)
                Catch
                End Try
                If Not IsValidated Then
                    Time.WaitFor.Wait(0.5)
                    Throw New Exception("Missing developer license")
                End If
                Return IsValidated
            Else
                Return True
            End If
        End Function

    End Class
End Namespace
