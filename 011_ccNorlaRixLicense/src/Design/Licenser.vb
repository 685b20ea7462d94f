' Wraps a license server client for one application and puts the login, registration, license
' download and startup checks behind dialogs and message boxes. Most members go through the Server
' property, which builds the client on first use and builds it again after mServer is cleared.
' LoginAsSeller, LoginAsCustomer and the IsSellerMode setter each clear it, so they should run
' before the calls that depend on that login. StartUp combines customer login, the state reported
' by the server and the request forms into one licensing state. Stored credentials and the last
' folder used live in per-domain application settings.
Imports cc.NorlaRix.Application
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Security
Imports cc.NorlaRix.Text
Imports cc.NorlaRix.Text.Texts
Imports cc.NorlaRix.Time
Imports cc.NorlaRix.License.Client
Imports cc.NorlaRix.License.LicService

Namespace Design
    Public NotInheritable Class Licenser
        ''' <summary>
        ''' Taken from Application.LicensingUrl and passed to every Server built by the Server
        ''' property.
        ''' </summary>
        Private Url As String
        ''' <summary>
        ''' Only the two-argument constructor sets this; a TcpPort of 0 makes the Server property
        ''' build a client from the URL alone.
        ''' </summary>
        Private TcpLicenseServiceInfo As ServiceClient.TcpLicenseServiceInfo
        Private LicApp As Server.ApplicationData
        Public GlobalLicenseDir As NorlaRix.Data.Dir
        ''' <summary>
        ''' Filled on first use by the Texts property from the "Server" text set.
        ''' </summary>
        Private mTexts As Text.Texts.Languages
        Private mServer As Server
        Private mCrypter As Crypt
        Public User As Server.UserData
        Private mIsSellerMode As Boolean

        ''' <summary>
        ''' The instance registers itself through My.Master.SetData while it is being built.
        ''' </summary>
        Public Sub New(ByVal Application As Server.ApplicationData)
            Url = Application.LicensingUrl
            LicApp = Application
            My.Master.SetData(Me)
        End Sub

        Public Sub New(ByVal Application As Server.ApplicationData, ByVal TcpLicenseServiceInfo As ServiceClient.TcpLicenseServiceInfo)
            Me.New(Application)
            Me.TcpLicenseServiceInfo = TcpLicenseServiceInfo
        End Sub

        Public Sub Quit()
        End Sub


        Public ReadOnly Property Application() As Server.ApplicationData
            Get
                Return LicApp
            End Get
        End Property

        Private ReadOnly Property Texts() As Languages
            Get
                If mTexts Is Nothing Then
                    mTexts = cc.NorlaRix.License.Server.Texts("Server")
                End If
                Return mTexts
            End Get
        End Property

        ''' <summary>
        ''' Uses the application data reported by the server when its Domain is non-empty, and
        ''' otherwise falls back to the data given to the constructor. Reading this builds the
        ''' Server if it does not exist yet.
        ''' </summary>
        Public ReadOnly Property LicApplication() As Server.ApplicationData
            Get
                If Server.LicApplication.Domain > "" Then
                    Return Server.LicApplication
                Else
                    Return LicApp
                End If
            End Get
        End Property


        Public ReadOnly Property LicensingState() As Server.LicensingStates
            Get
                Return Server.LicApplication.LicensingState
            End Get
        End Property

        ''' <summary>
        ''' Builds the client on first use and keeps it until a login or a seller mode change sets
        ''' mServer to Nothing.
        ''' </summary>
        Public ReadOnly Property Server() As Server
            Get
                If mServer Is Nothing Then
                    If TcpLicenseServiceInfo.TcpPort = 0 Then
                        mServer = New Server(LicApp, Url)
                    Else
                        mServer = New Server(LicApp, Url, TcpLicenseServiceInfo)
                    End If
                End If
                Return mServer
            End Get
        End Property

        ''' <summary>
        ''' The key mixes the licensed application's domain into a fixed suffix. The Crypt is
        ''' cached, so the domain in force at the first call decides the key from then on.
        ''' </summary>
        Private Function Crypter() As Crypt
            If mCrypter Is Nothing Then
                Dim Code As New Crypt.CrypterKey("NorlaRix.License", LicApplication.Domain & "d0728362-2708-421f-a235-eacc2a1a92ff")
                mCrypter = New Crypt(Code)
            End If
            Return mCrypter
        End Function

        Public Function ShortCutText() As String
            If Me.LicensingState = cc.NorlaRix.License.Server.LicensingStates.Licensed Then
                Return cc.NorlaRix.License.Server.Texts("FormInfo").Get("LicenseInfo")
            Else
                Return cc.NorlaRix.License.Server.Texts("FormInfo").Get("RegistrationInfo")
            End If
        End Function

        ''' <summary>
        ''' Prefills User from saved settings, shows the login form and saves what was entered.
        ''' Returns True only when the form was confirmed and the server then authenticated the
        ''' user.
        ''' </summary>
        Public Function LoginAsSeller() As Boolean
            Dim ret As Boolean
            ' Clearing the client here means LicApplication.Domain below is read through a fresh
            ' Server.
            mServer = Nothing
            ' This local Crypt, keyed by "User" plus the domain, shadows the Crypter function. The
            ' same key must be used to encrypt and to decrypt the stored values.
            Dim Crypter As New Crypt("User" & LicApplication.Domain)
            Try
                User.UserId = GetSetting(LicApplication.Domain, "UserData", "UserId", "")
                If User.UserId > "" Then User.UserId = Crypter.Decrypt(Crypt.TextToBytesOld(User.UserId))
                User.KeepPW = CBool(GetSetting(LicApplication.Domain, "UserData", "KeepLg", "0"))
                If User.KeepPW Then
                    User.Password = GetSetting(LicApplication.Domain, "UserData", "Password", "")
                    If User.Password > "" Then User.Password = Crypter.Decrypt(Crypt.TextToBytesOld(User.Password))
                End If
            Catch ex As Exception

            End Try
            Dim LoginForm As New Client.FormLogin
            If LoginForm.Fill(User) = Windows.Forms.DialogResult.OK Then
                SaveSetting(LicApplication.Domain, "UserData", "UserId", Crypt.BytesToTextOld(Crypter.Encrypt(User.UserId)))
                If User.KeepPW Then
                    SaveSetting(LicApplication.Domain, "UserData", "Password", Crypt.BytesToTextOld(Crypter.Encrypt(User.Password)))
                    ' "-1" is stored for true so that CBool("-1") returns True when the value is
                    ' read back above.
                    SaveSetting(LicApplication.Domain, "UserData", "KeepLg", "-1")
                Else
                    ' Without KeepPW the stored password is blanked, so the next seller login asks
                    ' for it again.
                    SaveSetting(LicApplication.Domain, "UserData", "Password", "")
                    SaveSetting(LicApplication.Domain, "UserData", "KeepLg", "0")
                End If
                If Server.Authenticate(User) Then
                    If Server.CheckForUpdate Then Cc.Do.Msg(Texts.Get("M1", "There was a program Update on the Server"), MsgBoxStyle.Information, "License Server")
                    ret = True
                Else
                    Cc.Do.Msg(Texts.Get("M3", "Authentication failure"), MsgBoxStyle.Information, "License Server")
                End If
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Replaces the credentials held in User and logs in as a customer against a freshly built
        ''' Server.
        ''' </summary>
        Public Function LoginAsCustomer(ByVal UserId As String, ByVal Password As String) As Boolean
            mServer = Nothing
            User.UserId = UserId
            User.Password = Password
            Return Server.CustomerLogin(User)
        End Function

        Public Function Authenticate() As Boolean
            Return Server.Authenticate(User)
        End Function

        Public Function CheckForUpdate(ByVal ExeName As String) As Boolean
            Dim ret As Boolean
            Dim UpdateDir As Dir = Directories.ExecutingDirectory("Update")
            ' Looks for an update in the "Update" folder under the executing directory and passes
            ' the full name of that folder's parent. A message is shown only when the installer
            ' reports that it installed an update.
            If NorlaRix.Update.Installer.CheckForUpdate(Update.InstallMode.Install, UpdateDir, ExeName, "", CType(UpdateDir.Parent, FileId).LongName) Then
                Cc.Do.Msg(Texts.Get("M2", "A program Update has been installed"), MsgBoxStyle.Information, "License Server")
            End If
            Return ret
        End Function

        Public Property IsSellerMode() As Boolean
            Get
                Return mIsSellerMode
            End Get
            Set(ByVal Value As Boolean)
                ' Dropping the client makes the next Server access build a new one after the mode
                ' change.
                mServer = Nothing
                mIsSellerMode = Value
            End Set
        End Property

        Public Function GetSellerIds() As SellerId()
            Dim ret As SellerId()
            ret = Server.GetSellerIds
            Return ret
        End Function

        Public Sub ShowRegistrationInfo()
            ' Sellers get no registration info dialog.
            If Not User.Seller.IsSeller Then
                WaitCursor = True
                Dim InfoForm As New FormInfo
                Dim Data As Server.LicensingFileData = Server.LicensingData
                ' Fill runs before SetData so the form is prepared before the licensing data is
                ' loaded into it.
                InfoForm.Fill()
                InfoForm.SetData(Data)
                InfoForm.ShowDialog()
            End If
        End Sub

        Public Function EditRegistration(ByVal FileData As Server.LicensingFileData) As DialogResult
            WaitCursor = True
            Dim ret As DialogResult
            Dim RegistrationForm As New FormLicense
            RegistrationForm.Fill()
            RegistrationForm.InitializeLifetimeService()
            RegistrationForm.SetData(FileData)
            ret = RegistrationForm.ShowDialog()
            ' A confirmed dialog makes the server reload its licensing file so the edited
            ' registration takes effect.
            If ret = Windows.Forms.DialogResult.OK Then Server.InitFile()
            Return ret
        End Function

        Public Function EditLicense(ByVal FileData As Server.LicensingFileData) As DialogResult
            WaitCursor = True
            Dim ret As DialogResult
            Dim LicenseForm As New FormLicense
            ' Uses the same form as EditRegistration, switched to license display before Fill.
            LicenseForm.IsShowLicense = True
            LicenseForm.Fill()
            LicenseForm.SetData(FileData)
            ret = LicenseForm.ShowDialog()
            If ret = Windows.Forms.DialogResult.OK Then Server.InitFile()
            Return ret
        End Function

        ''' <summary>
        ''' Shows the wait cursor while the server downloads the license and clears it on both
        ''' outcomes. Returns the server's result.
        ''' </summary>
        Public Function GetLicense() As Boolean
            WaitCursor = True
            Dim ret As Boolean
            If Server.GetLicense Then
                WaitCursor = False
                ret = True
            Else
                WaitCursor = False
            End If
            Return ret
        End Function

        Public Function HasNewLicense() As Boolean
            Return Server.HasNewerLicense
        End Function

        ''' <summary>
        ''' Shows one of four messages: a new license downloaded, download failed, no newer license
        ''' while one is already held, or no license created yet. Returns True only after a
        ''' successful download.
        ''' </summary>
        Public Function CheckForOnlineLicense() As Boolean
            Dim ret As Boolean
            Dim eg, df, ge As String
            If HasNewLicense() Then
                If GetLicense() Then
                    eg = "Sie haben gerade eine neue Lizenz von ?1? erhalten"
                    ge = "Ha appena ricevuto una nuova licenza per ?1?"
                    df = "You got a fresh license of ?1?"
                    ' The three wordings go to cc.To.Language, and its result then has the ?1?
                    ' placeholder replaced by the quoted application name.
                    ge = cc.To.Language(eg, ge, df)
                    ge = ge.Replace("?1?", "'" & LicApplication.Name & "'")
                    Cc.Do.Msg(ge, MsgBoxStyle.Information, "License Server")
                    ret = True
                Else
                    eg = "Beim Übertragen Ihrer Lizenz ist ein Fehler aufgetreten"
                    ge = "La trasmissione della Sua licenza d' uso ha dato un errore"
                    df = "There was an error on downloading your license"
                    Cc.Do.Msg(cc.To.Language(eg, ge, df), MsgBoxStyle.Exclamation, "License Server")
                End If
            Else
                ' With no newer license, whether one is already held decides which of the two
                ' messages is shown.
                Dim fd As Server.LicensingFileData = Server.LicensingData
                If fd.HasLicense Then
                    eg = "Keine neue Lizenz befindet sich auf dem Server"
                    ge = "Nessuna nuova licenza d' uso si trova sul Server"
                    df = "There is no new license on the Server"
                    Cc.Do.Msg(cc.To.Language(eg, ge, df), MsgBoxStyle.Information, "License Server")
                Else
                    eg = "Auf dem Server wurde noch keine Lizenz für Sie bereitsgestellt. Wenden Sie sich eventuell an Ihren Verkäufer"
                    ge = "Non è stata creata ancora la Sua licenza d' uso. Contatta eventualmente il Suo venditore"
                    df = "There was no license created for you. You may possibly contact your vendor"
                    Cc.Do.Msg(cc.To.Language(eg, ge, df), MsgBoxStyle.Information, "License Server")
                End If

            End If
            Return ret
        End Function

        ''' <summary>
        ''' Lets the user pick a license file, checks that it belongs to the current application and
        ''' customer, copies it into the bin folder and hands it to the server. Returns True only
        ''' when the server accepts it.
        ''' </summary>
        Public Function LoadFromFile() As Boolean
            Dim ret As Boolean
            Dim Texts As Text.Texts.Languages = cc.NorlaRix.License.Server.Texts("FormInfo")
            Dim Data As Server.LicensingFileData = Server.LicensingData
            ' Starts in the folder remembered from the last successful pick, or on the desktop
            ' when none is stored.
            Dim Dir As New NorlaRix.Data.Dir(GetSetting(LicApplication.Domain, "Settings", "LastDir", CType(NorlaRix.Data.Dir.SpecialDirs.DesktopDirectory, FileId).LongName))
            ' The expected name is Domain.Id.License; for example, domain "Shop" and application
            ' Id "7" give "Shop.7.License".
            Dim FileName As String = Data.Application.Domain & "." & Data.Application.Id & ".License"
            Dim Filter As New FileFilter
            Filter.Add(New FilterItem(FileName, "License"))
            Filter.AddAllFilesItem()
            Dim Lic As File = File.OpenFile(Dir, FileName, "", Filter)
            If Not Lic Is Nothing Then
                ' The folder is remembered as soon as a file is chosen, even if it is then
                ' rejected.
                SaveSetting(LicApplication.Domain, "Settings", "LastDir", CType(Lic.Dir, FileId).LongName)
                Dim FileData As Server.LicensingFileData = Server.LicensingData(Lic)
                ' Requires that the current data has an Id and a customer Id, that the file has
                ' both a registration and a license, and that domain plus application Id match.
                If Data.Id > "" AndAlso FileData.HasRegistration AndAlso FileData.HasLicense AndAlso FileData.Domain & FileData.Application.Id = Data.Domain & Data.Application.Id AndAlso Data.Customer.Id > "" Then
                    Dim Go As Boolean = True
                    ' Without a current license the file is always accepted. If the license Id
                    ' differs, it is accepted too. Only the same license Id leads to the date
                    ' check.
                    If Not Data.HasLicense Then
                    ElseIf Data.License.Id = FileData.License.Id Then
                        ' The file is refused when the current license has a change date, unless
                        ' the file data has a change date and the current license's date is
                        ' earlier than the file license's date.
                        If Not Data.License.ChangeDate.Equals(Date.MinValue) AndAlso Not (Not FileData.ChangeDate.Equals(Date.MinValue) AndAlso Data.License.ChangeDate < FileData.License.ChangeDate) Then
                            Cc.Do.Msg(Texts.Get("M1", "The license in the file is older or equal to your actual license"), MsgBoxStyle.Information)
                            Go = False
                        End If
                    End If
                    If Go Then
                        ' The file is copied under the expected name into the application's bin
                        ' folder before the server reads its data.
                        Dim Result As File.Result = Lic.Copy(cc.NorlaRix.Application.BinDir, FileName)
                        If Result.Done Then
                            If Server.GetLicense(FileData) Then
                                Cc.Do.Msg(Texts.Get("M2", "The license has been loaded"), MsgBoxStyle.Information)
                                ret = True
                            Else
                                Cc.Do.Msg("Exception: " & Lic.LastErr, MsgBoxStyle.Critical)
                            End If
                        End If
                    End If
                Else
                    Cc.Do.Msg(Texts.Get("M3", "This file is not a valid license file"), MsgBoxStyle.Exclamation)
                End If
            End If
            Return ret
        End Function

        Public Function IsActive(ByVal ComponentId As String) As Boolean
            ' Requires an earlier login that left a non-empty User.Id; otherwise an exception is
            ' thrown.
            If User.Id = "" Then Throw New Exception("Missing Login")
            Return Server.IsActive(ComponentId)
        End Function

        ''' <summary>
        ''' Logs in as customer first. A failed login returns False without asking the server.
        ''' </summary>
        Public Function IsActive(ByVal UserId As String, ByVal Password As String, ByVal ComponentId As String) As Boolean
            Dim ret As Boolean
            If LoginAsCustomer(UserId, Password) Then
                Return Server.IsActive(ComponentId)
            Else

            End If
            Return ret
        End Function

        ''' <summary>
        ''' With the Demo2 symbol defined the body is left out entirely. Otherwise a failed customer
        ''' login gives Ended, Licensed is returned at once, and a request form the user turns down
        ''' gives Ended.
        ''' </summary>
        Public Function StartUp(ByVal UserId As String, ByVal Password As String) As Server.LicensingStates
#If Not Demo2 Then
            Dim ret As Server.LicensingStates
            If LoginAsCustomer(UserId, Password) Then
                Select Case Server.StartUp
                    Case cc.NorlaRix.License.Server.LicensingStates.Empty
                    Case cc.NorlaRix.License.Server.LicensingStates.Ended
                        ' An ended state asks for registration or a license, and insists on it
                        ' when the application needs registration.
                        If Not ShowRequestForm(LicApplication.NeedToRegister) Then
                            ret = cc.NorlaRix.License.Server.LicensingStates.Ended
                            Return ret
                        End If
                    Case cc.NorlaRix.License.Server.LicensingStates.Licensed
                        ret = cc.NorlaRix.License.Server.LicensingStates.Licensed
                        Return ret
                    Case cc.NorlaRix.License.Server.LicensingStates.Ended
                        If Not ShowRequestForm(True) Then
                            ret = cc.NorlaRix.License.Server.LicensingStates.Ended
                            Return ret
                        End If
                    Case cc.NorlaRix.License.Server.LicensingStates.Registered
                        ' Example: with DaysAfterRegistrationDelay 14 and a day count of 20 from
                        ' the licensing file's LastTime, the demo days left are checked next. The
                        ' form is shown only when they still exceed DaysWithoutLicenseAlert.
                        If CShort(Dates.Days(Now, Server.LicensingData.File.LastTime)) > LicApplication.DaysAfterRegistrationDelay Then
                            If Server.Demo.DaysLeftWithoutLicense > LicApplication.DaysWithoutLicenseAlert Then
                                If Not ShowRequestForm(False) Then
                                    ret = cc.NorlaRix.License.Server.LicensingStates.Ended
                                    Return ret
                                End If
                            End If
                        End If
                End Select
                ' The server is asked again, so the result reflects a license or registration
                ' obtained through a request form.
                Return Server.StartUp
            Else
                ret = cc.NorlaRix.License.Server.LicensingStates.Ended
            End If
            Return ret
#End If
        End Function

        ''' <summary>
        ''' Treats an ended state that already has a registration as Registered, so such users get
        ''' the license request form instead of the registration one. Returns False for states other
        ''' than Ended and Registered.
        ''' </summary>
        Private Function ShowRequestForm(ByVal NeedToRegister As Boolean) As Boolean
            With Server
                Dim State As Server.LicensingStates = .LicensingState
                If State = cc.NorlaRix.License.Server.LicensingStates.Ended Then
                    With .LicensingData
                        If .HasRegistration Then
                            State = cc.NorlaRix.License.Server.LicensingStates.Registered
                        End If
                    End With
                End If
                Select Case State
                    Case cc.NorlaRix.License.Server.LicensingStates.Ended
                        Dim RegistrationRequestForm As New cc.NorlaRix.License.Client.FormRequestRegistration
                        RegistrationRequestForm.Fill()
                        RegistrationRequestForm.ShowDialog()
                        If RegistrationRequestForm.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                            ' A cancelled form still returns True unless registration is required
                            ' or the demo days left exceed DaysWithoutLicense. For example,
                            ' NeedToRegister False, 5 days left and a limit of 30 give True. Or
                            ' evaluates both sides, so Demo is always read.
                            If NeedToRegister Or .Demo.DaysLeftWithoutLicense > LicApplication.DaysWithoutLicense Then
                                Return False
                            End If
                        End If
                        Return True
                    Case cc.NorlaRix.License.Server.LicensingStates.Registered
                        Dim LicenseRequestForm As New cc.NorlaRix.License.Client.FormRequestLicense
                        LicenseRequestForm.Fill()
                        LicenseRequestForm.ShowDialog()
                        If LicenseRequestForm.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                            If NeedToRegister Or .Demo.DaysLeftWithoutLicense > LicApplication.DaysWithoutLicense Then
                                Return False
                            End If
                        End If
                        Return True
                End Select
            End With
            Return False
        End Function

        ''' <summary>
        ''' Returns the result the wizard dialog closed with.
        ''' </summary>
        Public Function ShowRegistrationWizard() As DialogResult
            Dim RegistrationWizard As New RegistrationWizardForm
            RegistrationWizard.Fill()
            RegistrationWizard.ShowDialog()
            Return RegistrationWizard.DialogResult
        End Function

#Region " EditLicenseItemEventArgs "

        ''' <summary>
        ''' Event data that carries one set of licensing file data as Item.
        ''' </summary>
        Public Class EditLicenseItemEventArgs
            Inherits EventArgs

            Public Item As Server.LicensingFileData

            Public Sub New(ByVal Item As Server.LicensingFileData)
                Me.Item = Item
            End Sub
        End Class

#End Region

    End Class

End Namespace
