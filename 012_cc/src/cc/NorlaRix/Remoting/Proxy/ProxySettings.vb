Namespace cc.NorlaRix.Remoting.Proxy

    ''' <summary>
    ''' The proxy server that a web client goes through; an empty address means a direct connection.
    ''' </summary>
    Public Class ProxySettings

        Public Address As String = String.Empty

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return Address Is Nothing OrElse Address.Trim = String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The proxy for Address, with the user's default credentials; Nothing when empty.
        ''' </summary>
        Public ReadOnly Property Proxy() As System.Net.IWebProxy
            Get
                If IsEmpty Then Return Nothing
                Return New System.Net.WebProxy(Address.Trim) With {.UseDefaultCredentials = True}
            End Get
        End Property

        ''' <summary>
        ''' Asks for the proxy address (e.g. "http://proxy:8080"); True when it changed.
        ''' </summary>
        Public Function Edit() As Boolean
            Dim Value As String = InputBox([To].Language("Proxy Adresse, leer für keinen Proxy", "Indirizzo del proxy, vuoto per nessun proxy", "Proxy address, empty for no proxy"),
                                           [To].Language("Proxy Einstellungen", "Impostazione Proxy", "Proxy Settings"), Address)
            If Value = Address Then Return False
            Address = Value
            Return True
        End Function

    End Class

End Namespace
