Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'The client of the licence web service (NorlaRix.LicenseService.asmx) in the form of a generated web
'reference: the operations and types that WebClient and Server use. Its URL is the setting
'NorlaRix_License_LicService_NorlaRix_Licenser; WebClient sets the application's LicensingUrl.
Namespace LicService

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="NorlaRixLicenserSoap", [Namespace]:="http://License.example")> _
    Partial Public Class NorlaRixLicenser
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        '''<remarks/>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.cc.NorlaRix.License.My.MySettings.Default.NorlaRix_License_LicService_NorlaRix_Licenser
        End Sub

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/HelloYou", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function HelloYou(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
            Dim results() As Object = Me.Invoke("HelloYou", New Object() {AppId, UserId, Password})
            Return CType(results(0), String)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/Authenticate", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function Authenticate(ByVal UserId As String, ByVal PassId As String) As Boolean
            Dim results() As Object = Me.Invoke("Authenticate", New Object() {UserId, PassId})
            Return CType(results(0), Boolean)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetLastError", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetLastError(ByVal KeyId As String) As String
            Dim results() As Object = Me.Invoke("GetLastError", New Object() {KeyId})
            Return CType(results(0), String)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/LogOff", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Sub LogOff(ByVal PassId As String)
            Me.Invoke("LogOff", New Object() {PassId})
        End Sub

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetUserAccountData", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetUserAccountData(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As UserAccountData
            Dim results() As Object = Me.Invoke("GetUserAccountData", New Object() {AppId, UserId, Password})
            Return CType(results(0), UserAccountData)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetSellerIds", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetSellerIds(ByVal PassId As String, ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal Pars As String) As SellerId()
            Dim results() As Object = Me.Invoke("GetSellerIds", New Object() {PassId, AppId, UserId, Password, Pars})
            Return CType(results(0), SellerId())
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/SendRegistration", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function SendRegistration(ByVal PassId As String, ByVal WebFile As WebFile, ByVal XmlArgs As String) As SendResults
            Dim results() As Object = Me.Invoke("SendRegistration", New Object() {PassId, WebFile, XmlArgs})
            Return CType(results(0), SendResults)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetRegistrations", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetRegistrations(ByVal PassId As String, ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal Pars As String) As WebFile()
            Dim results() As Object = Me.Invoke("GetRegistrations", New Object() {PassId, AppId, UserId, Password, Pars})
            Return CType(results(0), WebFile())
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/SendLicense", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function SendLicense(ByVal PassId As String, ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal WebFile As WebFile, ByVal XmlArgs As String) As SendResults
            Dim results() As Object = Me.Invoke("SendLicense", New Object() {PassId, AppId, UserId, Password, WebFile, XmlArgs})
            Return CType(results(0), SendResults)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetLicense", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetLicense(ByVal PassId As String, ByVal CustomerId As String, ByVal FileId As String, ByVal Pars As String) As WebFile
            Dim results() As Object = Me.Invoke("GetLicense", New Object() {PassId, CustomerId, FileId, Pars})
            Return CType(results(0), WebFile)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetLicenseId", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetLicenseId(ByVal PassId As String, ByVal CustomerId As String, ByVal FileId As String, ByVal Pars As String) As WebFileId
            Dim results() As Object = Me.Invoke("GetLicenseId", New Object() {PassId, CustomerId, FileId, Pars})
            Return CType(results(0), WebFileId)
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/GetLicenses", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetLicenses(ByVal PassId As String, ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal Pars As String) As WebFile()
            Dim results() As Object = Me.Invoke("GetLicenses", New Object() {PassId, AppId, UserId, Password, Pars})
            Return CType(results(0), WebFile())
        End Function

        '''<remarks/>
        <SoapDocumentMethodAttribute("http://License.example/DeleteFile", RequestNamespace:="http://License.example", ResponseNamespace:="http://License.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function DeleteFile(ByVal PassId As String, ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal FileName As String, ByVal Pars As String) As Boolean
            Dim results() As Object = Me.Invoke("DeleteFile", New Object() {PassId, AppId, UserId, Password, FileName, Pars})
            Return CType(results(0), Boolean)
        End Function
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), XmlTypeAttribute([Namespace]:="http://License.example")> _
    Partial Public Class UserAccountData
        Public Id As String
        Public Account As String
        Public Seller As SellerId
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), XmlTypeAttribute([Namespace]:="http://License.example")> _
    Partial Public Class SellerId
        Public Id As String
        Public Name As String
        Public Telefon As String
        Public Email As String
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), XmlTypeAttribute([Namespace]:="http://License.example")> _
    Partial Public Class WebFileId
        Public Id As String
        Public Length As Integer
        Public Time As Date
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), XmlTypeAttribute([Namespace]:="http://License.example")> _
    Partial Public Class WebFile
        Public Id As WebFileId
        <XmlElementAttribute(DataType:="base64Binary")> Public Content() As Byte
        Public Err As String
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), XmlTypeAttribute([Namespace]:="http://License.example")> _
    Public Enum SendResults
        '''<remarks>Nothing sent: no login, or the service not reached.</remarks>
        Empty
        RegistrationAccepted
        LicenseExists
        Refused
    End Enum
End Namespace
