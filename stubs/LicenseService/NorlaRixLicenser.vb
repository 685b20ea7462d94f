' Stand-in for the licence web service that 011's LicService.NorlaRixLicenser calls; the real service
' can't be had. It speaks the proxy's SOAP (same operations, types and namespace) and refuses every
' request: a login gets a salt and then fails, no licence, seller or account is given, and an upload
' is refused. tools/servers.sh serves it with stubs/WebServiceHost on
' http://127.0.0.1:8012/NorlaRix.LicenseService.asmx.
Imports System.Web.Services
Imports System.Xml.Serialization

Namespace LicenseService

    <WebService([Namespace]:="http://License.example")>
    Public Class NorlaRixLicenser
        Inherits System.Web.Services.WebService

        Private Const Refusal As String = "Refused: this licence server is a stand-in and gives no login"

        <WebMethod()> Public Function HelloYou(AppId As String, UserId As String, Password As String) As String
            Return Guid.NewGuid.ToString
        End Function
        <WebMethod()> Public Function Authenticate(UserId As String, PassId As String) As Boolean
            Return False
        End Function
        <WebMethod()> Public Function GetLastError(KeyId As String) As String
            Return Refusal
        End Function
        <WebMethod()> Public Sub LogOff(PassId As String)
        End Sub
        <WebMethod()> Public Function GetUserAccountData(AppId As String, UserId As String, Password As String) As UserAccountData
            Return Nothing
        End Function
        <WebMethod()> Public Function GetSellerIds(PassId As String, AppId As String, UserId As String, Password As String, Pars As String) As SellerId()
            Return Nothing
        End Function
        <WebMethod()> Public Function SendRegistration(PassId As String, WebFile As WebFile, XmlArgs As String) As SendResults
            Return SendResults.Refused
        End Function
        <WebMethod()> Public Function GetRegistrations(PassId As String, AppId As String, UserId As String, Password As String, Pars As String) As WebFile()
            Return Nothing
        End Function
        <WebMethod()> Public Function SendLicense(PassId As String, AppId As String, UserId As String, Password As String, WebFile As WebFile, XmlArgs As String) As SendResults
            Return SendResults.Refused
        End Function
        <WebMethod()> Public Function GetLicense(PassId As String, CustomerId As String, FileId As String, Pars As String) As WebFile
            Return Nothing
        End Function
        <WebMethod()> Public Function GetLicenseId(PassId As String, CustomerId As String, FileId As String, Pars As String) As WebFileId
            Return Nothing
        End Function
        <WebMethod()> Public Function GetLicenses(PassId As String, AppId As String, UserId As String, Password As String, Pars As String) As WebFile()
            Return Nothing
        End Function
        <WebMethod()> Public Function DeleteFile(PassId As String, AppId As String, UserId As String, Password As String, FileName As String, Pars As String) As Boolean
            Return False
        End Function
    End Class

    <XmlType([Namespace]:="http://License.example")>
    Public Class UserAccountData
        Public Id As String
        Public Account As String
        Public Seller As SellerId
    End Class

    <XmlType([Namespace]:="http://License.example")>
    Public Class SellerId
        Public Id As String
        Public Name As String
        Public Telefon As String
        Public Email As String
    End Class

    <XmlType([Namespace]:="http://License.example")>
    Public Class WebFileId
        Public Id As String
        Public Length As Integer
        Public Time As Date
    End Class

    <XmlType([Namespace]:="http://License.example")>
    Public Class WebFile
        Public Id As WebFileId
        Public Content As Byte()
        Public Err As String
    End Class

    <XmlType([Namespace]:="http://License.example")>
    Public Enum SendResults
        Empty
        RegistrationAccepted
        LicenseExists
        Refused
    End Enum

End Namespace
