' Wraps a license web service for one user and builds on the generic remoting web client with the
' user's domain, id and password. Each operation first ensures authentication: it reuses State's
' flag if set, or otherwise calls the base Authenticate with a lazily created service proxy. Many
' operations also gate on seller status. Sellers can send licenses, list registrations and
' licenses, delete files and check for binary updates, while non-sellers can fetch a license or
' its id. Service exceptions are swallowed, and, as with failed checks, the function then returns
' Nothing or its type's default.
Option Strict On
Option Explicit On

Imports cc.NorlaRix.Remoting
Imports cc.NorlaRix.License.Server
Imports cc.NorlaRix.Remoting.Web

Friend NotInheritable Class WebClient
    Inherits cc.NorlaRix.Remoting.Web.WebClient(Of LicService.WebFileId, LicService.WebFile)
    Private User As UserData
    Sub New(ByVal URL As String, ByVal User As UserData)
        MyBase.New(URL, User.Domain, User.UserId, User.Password)
        ' A fresh WebClientArgs becomes State so its StateChanged is handled below; it takes the
        ' UserId the base holds.
        State = New WebClientArgs
        State.UserId = UserId
        Me.User = User
    End Sub
    Public Shadows Event StateChanged(ByVal Sender As Object, ByVal State As WebClientArgs)
    ''' <summary>
    ''' Re-raised through the shadowing event so listeners receive this client as the sender along
    ''' with the current State.
    ''' </summary>
    Private Sub State_StateChanged() Handles State.StateChanged
        RaiseEvent StateChanged(Me, State)
    End Sub

#Region "Web Service"
    Private Initialized As Boolean
    Private mWS As LicService.NorlaRixLicenser
    Private ReadOnly Property WS() As LicService.NorlaRixLicenser
        Get
            ' The proxy is created on first use and pointed at the constructor's URL; if creation
            ' throws, mWS stays Nothing and the next read tries again.
            If mWS Is Nothing Then
                Try
                    mWS = New LicService.NorlaRixLicenser
                    mWS.Url = URL
                Catch ex As Exception

                End Try
            End If
            Return mWS
        End Get
    End Property
#End Region

    Public Function CheckForUpdate(ByVal BinUpdateDir As cc.NorlaRix.Data.Dir) As Boolean
        Dim Update As Boolean
        ' VB's And does not short-circuit, so authentication runs even for non-sellers; only
        ' sellers then fetch updates from "\BinService" into BinUpdateDir.
        If IsAuthenticated() And User.Seller.IsSeller Then
            If GetBinUpdate("\BinService", BinUpdateDir) Then Update = True
        End If
        Return Update
    End Function

    Friend Function Authenticate() As Boolean
        Return IsAuthenticated()
    End Function
    Private Function IsAuthenticated() As Boolean
        ' When State already reports authentication, the service is not contacted again.
        If State.IsAuthenticated Then Return True
        Return MyBase.Authenticate(WS)
    End Function

#Region "User Account"
    Friend Function GetUserAccount() As LicService.UserAccountData
        If IsAuthenticated() Then
            ' Unauthenticated callers fall through and get Nothing.
            Return WS.GetUserAccountData(AppId, UserId, Password)
        End If
    End Function

#Region "Registartion"
    Public Function GetSellerIds() As LicService.SellerId()
        If IsAuthenticated() Then
            Return WS.GetSellerIds(PassId, AppId, UserId, Password, "")
        Else
            Return Nothing
        End If
    End Function

    Public Function SendRegistration(ByVal File As cc.NorlaRix.Data.File, ByVal LicFileName As String, ByVal XmlArgs As String) As LicService.SendResults
        If IsAuthenticated() Then
            ' The file is wrapped as a WebFile and its Id is set to LicFileName before sending;
            ' unlike SendLicense, this needs no seller status.
            Dim WF As LicService.WebFile = WebFileOf(File)
            WF.Id.Id = LicFileName
            Try
                Return WS.SendRegistration(PassId, WF, XmlArgs)
            Catch ex As Exception

            End Try
        End If
    End Function
    Public Function GetRegistrations() As LicService.WebFile()
        ' Only sellers may list registrations; all other cases return Nothing.
        If User.Seller.IsSeller Then
            If IsAuthenticated() Then
                Try
                    Return WS.GetRegistrations(PassId, AppId, UserId, Password, "")
                Catch ex As Exception
                End Try
            End If
        End If
        Return Nothing
    End Function
    Public Function SendLicense(ByVal File As cc.NorlaRix.Data.File, ByVal LicFileName As String, ByVal XmlArgs As String) As LicService.SendResults
        ' For non-sellers, unauthenticated users or a service exception, the result is the default
        ' SendResults.
        If User.Seller.IsSeller Then
            If IsAuthenticated() Then
                Dim WF As LicService.WebFile = WebFileOf(File)
                WF.Id.Id = LicFileName
                Try
                    Return WS.SendLicense(PassId, AppId, UserId, Password, WF, XmlArgs)
                Catch ex As Exception

                End Try
            End If
        End If

    End Function
    Public Function GetLicense(ByVal CustomerId As String, ByVal FileId As String, ByVal TargetFile As cc.NorlaRix.Data.File) As cc.NorlaRix.Data.File
        ' Only non-sellers fetch licenses; the received file takes the target file's name and is
        ' saved into the target's directory, and the saved file is returned.
        If Not User.Seller.IsSeller Then
            If IsAuthenticated() Then
                Try
                    Dim WF As LicService.WebFile = WS.GetLicense(PassId, CustomerId, FileId, "")
                    If WF IsNot Nothing Then
                        WF.Id.Id = TargetFile.Name
                        Return SaveFile(WF, TargetFile.Dir)
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Function
    Public Function GetLicenseId(ByVal CustomerId As String, ByVal FileId As String) As LicService.WebFileId
        ' Like GetLicense, this is refused for sellers and returns Nothing then or on any failure.
        If Not User.Seller.IsSeller Then
            If IsAuthenticated() Then
                Try
                    Dim WFI As LicService.WebFileId = WS.GetLicenseId(PassId, CustomerId, FileId, "")
                    Return WFI
                Catch ex As Exception

                End Try
            End If
        End If
    End Function
    Public Function GetLicenses() As LicService.WebFile()
        ' Seller-only; other users and service errors get Nothing.
        If User.Seller.IsSeller Then
            If IsAuthenticated() Then
                Try
                    Return WS.GetLicenses(PassId, AppId, UserId, Password, "")
                Catch ex As Exception

                End Try
            End If
        End If
    End Function
    Public Function DeleteFile(ByVal FileName As String) As Boolean
        If User.Seller.IsSeller Then
            If IsAuthenticated() Then
                Try
                    ' A refusal or an exception leaves the Boolean at its default, so the result
                    ' is False.
                    Return WS.DeleteFile(PassId, AppId, UserId, Password, FileName, "")
                Catch ex As Exception

                End Try
            End If
        End If
    End Function
#End Region

#End Region

End Class
