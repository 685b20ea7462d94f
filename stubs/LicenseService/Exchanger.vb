' Stand-in for the exchange web service (Exchanger.asmx) at which 007's licence activation
' (AI.AIWebClient on 012's WebClient with the update proxy, SOAP namespace http://Update.example) logs
' in; the real one can't be had. Like NorlaRixLicenser it refuses: a salt, then no login. tools/servers.sh
' serves it on http://127.0.0.1:8012/NorlaRix.Exchanger.asmx (007's setting NorlaRix_AI_Exchanger).
Imports System.Web.Services

Namespace LicenseService

    <WebService([Namespace]:="http://Update.example")>
    Public Class Exchanger
        Inherits System.Web.Services.WebService

        <WebMethod()> Public Function Hello(AppId As String, UserId As String) As String
            Return Guid.NewGuid.ToString
        End Function
        <WebMethod()> Public Function Authenticate(UserId As String, PassId As String) As Boolean
            Return False
        End Function
        <WebMethod()> Public Function GetLastError(DevPw As String) As String
            Return "Refused: this licence server is a stand-in and gives no login"
        End Function
    End Class

End Namespace
