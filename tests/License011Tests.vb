Imports cc.NorlaRix.License

''' <summary>
''' 011 licensing: licence state, registration wizard, licence files, request and data dialogs, seller
''' login, against the refusing licence service stand-in (stubs/LicenseService, served by
''' tools/servers.sh). Each test begins behind the checks in its own code: the keys they compare with,
''' a temporary BaseDir and an application of its own (its demo dates in Mono's registry).
''' </summary>
Public Class License011Tests
    Implements IDisposable

    Private Shared ReadOnly Url As String = cc.NorlaRix.License.My.MySettings.Default.NorlaRix_License_LicService_NorlaRix_Licenser
    Private Const WizardKey As String = "Software\NorlaRix\JALMETO.Registration"
    Private ReadOnly Language As cc.World.LanguageIds = cc.NorlaRix.Application.LanguageId
    Private ReadOnly Leftovers As New List(Of String)

    Public Sub New()
        cc.NorlaRix.Application.LanguageId = cc.World.LanguageIds.English
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cc.NorlaRix.Application.LanguageId = Language
        For Each F In Leftovers
            If File.Exists(F) Then File.Delete(F)
        Next
    End Sub

    Private Shared Function NewApplication(BaseDir As String) As Server.ApplicationData
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.License.Licenser).LicenseKey = "00000000-0000-0000-0000-000000000000"
        LicenseMaster.BaseDir = New cc.NorlaRix.Data.Dir(BaseDir)
        Dim App As New Server.ApplicationData With {.Domain = "NrxTest011", .Id = "App" & Guid.NewGuid.ToString("N").Substring(0, 8),
            .Name = "Test App", .LicensingUrl = Url}
        App.DaysWithoutLicense = 30
        Return App
    End Function

    Private Shared Function FileOf(Dir As String, App As Server.ApplicationData, Kind As String) As String
        Return Path.Combine(Dir, App.Domain & "." & App.Id & "." & Kind)
    End Function

    ''' <summary>The customer's registration as the wizard saves it.</summary>
    Private Shared Sub Register(L As Design.Licenser)
        L.Server.LicensingData = New Server.LicensingFileData With {
            .Seller = New Server.SellerData With {.Id = "NorlaRix", .Name = "NorlaRix"},
            .Customer = New Server.CustomerData With {.Name = "Rossi Srl", .Address = "Via Roma 1", .Zip = "00100", .City = "Roma",
                .Country = "IT", .Language = "IT", .UserType = "Firm", .VATId = "IT01234567897", .TaxNumber = "RSSMRA85T10A562S",
                .Email = "info@rossi.example"}}
    End Sub

    ''' <summary>
    ''' The seller's side: a licence for a registration, written by Server in seller mode (as Authenticate
    ''' leaves it before the web login, which the stand-in refuses) into Folder.
    ''' </summary>
    Private Shared Function IssueLicense(App As Server.ApplicationData, Registration As Server.LicensingFileData, Folder As String,
                                         EndDate As Date, ParamArray Components As String()) As String
        Dim Seller As New Server(App, "")
        Dim User As New Server.UserData
        User.mSeller.mIsSeller = True
        Assert.False(Seller.Authenticate(User))
        Dim Lic As New Server.LicenseData With {.NumberOfLicenses = 1, .BeginDate = Today, .EndDate = EndDate}
        For Each C In Components
            Lic.Components.Add(New Server.LicComponentData With {.Id = C, .Name = C})
        Next
        Registration.Application = App
        Registration.License = Lic
        Dim Name = FileOf(Folder, App, "License")
        Seller.LicensingData(New cc.NorlaRix.Data.File(Name)) = Registration
        Return Name
    End Function

    ''' <summary>Runs Action and returns the texts of the messages it gives ([Do].Msg), which are not shown.</summary>
    Private Shared Function Messages(Action As Action) As List(Of String)
        Dim Texts As New List(Of String)
        Dim Before = Sub(s As Object, e As cc.NorlaRix.MsgBeforeEventArgs)
                         Texts.Add(e.Text)
                         e.Cancel = True
                     End Sub
        AddHandler cc.My.SystemMaster.Events.BeforeMsg, Before
        Try
            Action()
        Finally
            RemoveHandler cc.My.SystemMaster.Events.BeforeMsg, Before
        End Try
        Return Texts
    End Function

    ''' <summary>Runs Action; Work gets the first modal form it opens, later ones are answered Cancel.</summary>
    Private Shared Function WorkDialog(Action As Action, Work As Action(Of Form)) As List(Of String)
        Return Ui.WorkDialog(Action, Work, DialogResult.Cancel)
    End Function

    Private Shared Sub NextPage(W As Design.RegistrationWizard)
        W.Wizard1.Controls.OfType(Of Panel).SelectMany(Function(P) P.Controls.OfType(Of Button)).
            Single(Function(B) B.Text = W.Wizard1.NextButtonText).PerformClick()
    End Sub

    Private Shared Function Rows(View As ListView) As List(Of String)
        Return View.Items.Cast(Of ListViewItem).Select(Function(I) String.Join("=", I.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(S) S.Text.Trim))).ToList
    End Function

    ''' <summary>Job 1: the state follows the files in BaseDir; the components follow the licence.</summary>
    <Fact>
    Sub StateFollowsTheRegistrationAndLicenceFilesInBaseDir()
        Dim Dir = NewTempDir("license011state")
        Dim App = NewApplication(Dir)
        Dim L As New Design.Licenser(App)
        Dim Master As New LicenseMaster(L)

        ' No file: the demo phase, in which everything runs.
        Assert.Equal(Server.LicensingStates.AfterInstall, L.StartUp("Customer", "pw"))
        Assert.True(Master.IsActive)
        Assert.False(Master.IsRegistered)
        Assert.True(L.IsActive("Customer", "pw", "Backup"))
        ' No login (no password): no start and nothing active.
        Assert.Equal(Server.LicensingStates.Ended, L.StartUp("Customer", ""))
        Assert.False(L.IsActive("Customer", "", "Backup"))

        Assert.Equal(Server.LicensingStates.AfterInstall, L.StartUp("Customer", "pw"))
        Register(L)
        Assert.True(File.Exists(FileOf(Dir, App, "Registration")))
        Assert.Equal(Server.LicensingStates.Registered, L.StartUp("Customer", "pw"))
        Assert.True(Master.IsRegistered)
        Assert.True(L.IsActive("Customer", "pw", "Backup"))

        ' The seller's licence for this registration, with the component Backup.
        Dim Registration = L.Server.LicensingData
        Dim Outbox = NewTempDir("license011seller")
        File.Copy(IssueLicense(App, Registration, Outbox, Date.MinValue, "Backup"), FileOf(Dir, App, "License"))
        Assert.Equal(Server.LicensingStates.Licensed, L.StartUp("Customer", "pw"))
        Assert.True(Master.IsLicensed)
        Assert.True(L.IsActive("Customer", "pw", App.Id))
        Assert.True(L.IsActive("Customer", "pw", "Backup"))
        Assert.False(L.IsActive("Customer", "pw", "Scheduler"))

        ' A licence that ended yesterday leaves the registration.
        File.Copy(IssueLicense(App, Registration, Outbox, Today.AddDays(-1), "Backup"), FileOf(Dir, App, "License"), True)
        Assert.Equal(Server.LicensingStates.Registered, L.StartUp("Customer", "pw"))
        Assert.False(Master.IsLicensed)
    End Sub

    ''' <summary>Job 2: the wizard checks each page, saves the registration and says the upload was refused.</summary>
    <Fact>
    Sub WizardChecksTheEntriesSavesTheRegistrationAndReportsTheRefusedUpload()
        Dim Dir = NewTempDir("license011wizard")
        Dim App = NewApplication(Dir)
        Dim L As New Design.Licenser(App)
        Assert.Equal(Server.LicensingStates.AfterInstall, L.StartUp("Customer", "pw"))
        cc.NorlaRix.Registry.Set(WizardKey, "Name1", "")
        Dim F As New Design.RegistrationWizardForm
        F.Fill()
        F.Show()
        Dim W = F.RegistrationWizard1
        NextPage(W)
        Assert.True(W.WizardPage2.Visible)
        For Each C In {W.chIT, W.chDE, W.chAT, W.chOtherCountry}
            C.Checked = False
        Next
        Assert.Equal({"You need select one Country"}, Messages(Sub() NextPage(W)))
        Assert.True(W.WizardPage2.Visible)
        W.chIT.Checked = True
        NextPage(W)
        W.chFirm.Checked = True
        W.cbLanguage.SelectedIndex = 1
        NextPage(W)
        Assert.True(W.WizardPage4.Visible)
        W.txName1.Text = "Rossi Srl"
        W.txAddress.Text = "Via Roma 1"
        W.txZip.Text = "001"
        W.txCity.Text = "Roma"
        Assert.Equal({"Please enter the complete Address"}, Messages(Sub() NextPage(W)))
        W.txZip.Text = "00100"
        NextPage(W)
        Assert.True(W.WizardPage5.Visible)
        W.txEmail.Text = "info@rossi.example"
        W.txVATId.Text = "IT01234567897"
        W.chCompany.Checked = False
        W.txTaxNumber.Text = "RSSMRA85T10A562X"
        Assert.Equal({"The Tax Number is false"}, Messages(Sub() NextPage(W)))
        W.txTaxNumber.Text = "RSSMRA85T10A562S"
        NextPage(W)
        Assert.True(W.WizardPage6.Visible)
        Assert.Equal("Rossi Srl", cc.NorlaRix.Registry.Get(WizardKey, "Name1", ""))

        ' Save to disk: the registration goes to BaseDir; the copy's save dialog is cancelled.
        Assert.Single(AnswerDialogs(Sub() W.bSave.PerformClick(), DialogResult.Cancel))
        Assert.True(File.Exists(FileOf(Dir, App, "Registration")))
        Dim Saved = L.Server.LicensingData
        ' The tax number's box shows the Codice Fiscale's mask since the error put the focus there.
        Assert.Equal(("Rossi Srl", "IT", "IT", "Firm", "IT01234567897", "RSS MRA 85T10 A562 S"),
                     (Saved.Customer.Name, Saved.Customer.Country, Saved.Customer.Language, Saved.Customer.UserType, Saved.Customer.VATId, Saved.Customer.TaxNumber))
        Assert.Equal("NorlaRix", Saved.Seller.Id)
        Assert.True(Saved.HasRegistration)

        ' Upload: the licence server (the stand-in) refuses it, and the wizard says so and stays.
        Dim Said = Messages(Sub() W.bUpload.PerformClick())
        Assert.Single(Said)
        Assert.StartsWith("The Registration file was refused by the Server or the Server is not available", Said(0))
        Assert.True(F.Visible)
        F.Close()
        Assert.Equal(Server.LicensingStates.Registered, L.StartUp("Customer", "pw"))
    End Sub

    ''' <summary>Job 2: a first run of the wizard takes the registration file it finds in the program folder.</summary>
    <Fact>
    Sub WizardImportsTheRegistrationFileInTheProgramFolder()
        Dim Dir = NewTempDir("license011import")
        Dim App = NewApplication(Dir)
        Dim L As New Design.Licenser(App)
        L.StartUp("Customer", "pw")
        Register(L)
        Dim Found = FileOf(cc.NorlaRix.Application.BinDir.LongName, App, "Registration")
        Leftovers.Add(Found)
        File.Copy(FileOf(Dir, App, "Registration"), Found)
        cc.NorlaRix.Registry.Set(WizardKey, "Name1", "")

        Dim F As New Design.RegistrationWizardForm
        F.Fill()
        F.Show()
        Dim W = F.RegistrationWizard1
        NextPage(W)
        Assert.True(W.chIT.Checked)
        Assert.True(W.chFirm.Checked)
        Assert.Equal(1, W.cbLanguage.SelectedIndex)
        Assert.Equal(("Rossi Srl", "Via Roma 1", "00100", "Roma"), (W.txName1.Text, W.txAddress.Text, W.txZip.Text, W.txCity.Text))
        Assert.Equal(("info@rossi.example", "IT01234567897", "RSSMRA85T10A562S"), (W.txEmail.Text, W.txVATId.Text, W.txTaxNumber.Text))
        Assert.False(W.chCompany.Checked)
        F.Close()
    End Sub

    ''' <summary>Job 3: a licence file is checked and copied to the program folder; the licence server gives none.</summary>
    <Fact>
    Sub LicenceFromAFileIsCheckedAndLoaded_OnlineThereIsNone()
        Dim Bin = cc.NorlaRix.Application.BinDir.LongName
        Dim App = NewApplication(Bin)
        Leftovers.AddRange({FileOf(Bin, App, "Registration"), FileOf(Bin, App, "License")})
        Dim L As New Design.Licenser(App)
        L.StartUp("Customer", "pw")
        Register(L)
        Dim Registration = L.Server.LicensingData

        Assert.False(L.GetLicense())

        ' A licence of another application under this application's name is no licence.
        Dim Other = App
        Other.Id = App.Id & "X"
        Dim Mail = NewTempDir("license011mail")
        File.Move(IssueLicense(Other, Registration, Mail, Date.MinValue), FileOf(Mail, App, "License"))
        SaveSetting(App.Domain, "Settings", "LastDir", Mail)
        Dim Said = Messages(Sub() Assert.Single(AcceptDialogs(Sub() Assert.False(L.LoadFromFile()))))
        Assert.Equal({"This file is not a valid license file"}, Said)
        Assert.False(File.Exists(FileOf(Bin, App, "License")))

        Dim Mail2 = NewTempDir("license011mail")
        IssueLicense(App, Registration, Mail2, Date.MinValue)
        SaveSetting(App.Domain, "Settings", "LastDir", Mail2)
        Said = Messages(Sub() Assert.Single(AcceptDialogs(Sub() Assert.True(L.LoadFromFile()))))
        Assert.Equal({"The license has been loaded"}, Said)
        Assert.True(File.Exists(FileOf(Bin, App, "License")))
        Assert.False(File.Exists(FileOf(Bin, App, "Registration")))
        Assert.Equal(Server.LicensingStates.Licensed, L.LicensingState)
    End Sub

    ''' <summary>Job 4: registered days ago without a licence, the start asks for one; the download is refused.</summary>
    <Fact>
    Sub StartAsksForTheLicenceAndTheDownloadFindsNone()
        Dim Dir = NewTempDir("license011request")
        Dim App = NewApplication(Dir)
        Dim L As New Design.Licenser(App)
        L.StartUp("Customer", "pw")
        Register(L)
        File.SetLastWriteTime(FileOf(Dir, App, "Registration"), Now.AddDays(-2))

        Dim Said As New List(Of String)
        Dim State As Server.LicensingStates
        Dim Shown = WorkDialog(Sub() State = L.StartUp("Customer", "pw"),
                               Sub(F)
                                   Dim Panel = CType(F, Client.FormRequestLicense).EditRequestLicense1
                                   Assert.Equal("Test App", Panel.lbTitel.Text)
                                   Said.AddRange(Messages(Sub() Panel.bDownLoad.PerformClick()))
                                   F.DialogResult = DialogResult.Cancel
                               End Sub)
        Assert.Equal({"License - Test App"}, Shown)
        Assert.Equal({"There is not license present on the Internet" & vbCrLf & vbCrLf & "Please contact us"}, Said)
        ' Not needed yet: the program goes on registered.
        Assert.Equal(Server.LicensingStates.Registered, State)
    End Sub

    ''' <summary>Job 4: the registration request opens the wizard in its place and closes with its result.</summary>
    <Fact>
    Sub RegistrationRequestOpensTheWizard()
        Dim App = NewApplication(NewTempDir("license011ask"))
        Dim L As New Design.Licenser(App)
        L.StartUp("Customer", "pw")
        Dim F As New Client.FormRequestRegistration
        F.Fill()
        F.Show()
        Assert.Contains("30 days", F.EditRequestRegistration1.lbDescription.Text)
        Dim Shown = AnswerDialogs(Sub() F.EditRequestRegistration1.bRegister.PerformClick(), DialogResult.Cancel)
        Assert.Equal({"Registration of the Test App"}, Shown)
        Assert.Equal(DialogResult.Cancel, F.DialogResult)
        Assert.False(F.Visible)
    End Sub

    ''' <summary>Job 5: the info shows the licence; the registration can be saved, mailed and has its privacy statement.</summary>
    <Fact>
    Sub DataIsShownMailedAndExplained()
        Dim Dir = NewTempDir("license011show")
        Dim App = NewApplication(Dir)
        Dim L As New Design.Licenser(App)
        L.StartUp("Customer", "pw")
        Register(L)

        ' The registration: no licence rows; mailed to the licensing address as an attachment.
        Dim Edit As New Design.FormLicense
        Edit.Fill()
        Edit.SetData(L.Server.LicensingData)
        Edit.Show()
        Dim Shown = Rows(Edit.EditLicense1.lvData)
        Assert.Contains("Name=Rossi Srl", Shown)
        Assert.Contains("VAT Id Number=IT01234567897", Shown)
        Assert.DoesNotContain(Shown, Function(R) R.StartsWith("Number of licenses"))
        Assert.Single(AnswerDialogs(Sub() Edit.bSave.PerformClick(), DialogResult.Cancel))
        Dim Mailer = NewTempDir("license011xdg")
        File.WriteAllText(Path.Combine(Mailer, "xdg-open"), "#!/bin/sh" & vbLf & "cp ""$1"" """ & Path.Combine(Mailer, "opened.eml") & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(Mailer, "xdg-open") & """").WaitForExit()
        Dim OldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Mailer & ":" & OldPath)
        Try
            Edit.bMail.PerformClick()
        Finally
            Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
        Dim Mail = File.ReadAllText(Path.Combine(Mailer, "opened.eml"))
        Assert.Contains("To: info@licensing.example", Mail)
        Assert.Contains("Subject: Registration Test App", Mail)
        Assert.Contains("filename=" & Path.GetFileName(FileOf(Dir, App, "Registration")), Mail)
        Dim Privacy As String = ""
        WorkDialog(Sub() Edit.bPrivacy.PerformClick(), Sub(F)
                                                           Privacy = CType(F, Design.FormPrivacy).txPrivacy.Text
                                                           F.Close()
                                                       End Sub)
        Assert.Contains("license of Test App", Privacy)
        Edit.Close()

        ' Licensed: the info shows the licence and its component.
        File.Copy(IssueLicense(App, L.Server.LicensingData, NewTempDir("license011seller"), Date.MinValue, "Backup"), FileOf(Dir, App, "License"))
        L.StartUp("Customer", "pw")
        Dim Info As New List(Of String)
        WorkDialog(Sub() L.ShowRegistrationInfo(), Sub(F)
                                                         Info = Rows(CType(F, Design.FormInfo).EditInfo1.lvData)
                                                         F.Close()
                                                     End Sub)
        Assert.Contains("Name=Rossi Srl", Info)
        Assert.Contains("Number of licenses=1", Info)
        Assert.Contains("Active=Yes", Info)
        Assert.Contains("Component=Backup", Info)
    End Sub

    ''' <summary>Job 6: the seller's login is kept (encrypted) and the licence server refuses it.</summary>
    <Fact>
    Sub SellerLoginIsKeptAndRefused()
        Dim App = NewApplication(NewTempDir("license011seller"))
        Dim L As New Design.Licenser(App)
        Dim Ok As Boolean = True
        Dim Said As New List(Of String)
        Dim Shown = WorkDialog(Sub() Said = Messages(Sub() Ok = L.LoginAsSeller()),
                               Sub(F)
                                   Dim Login = CType(F, Client.FormLogin)
                                   Login.txUserId.Text = "seller"
                                   Login.txPassword.Text = "secret"
                                   Login.chKeepPW.Checked = True
                                   Login.bOK.PerformClick()
                               End Sub)
        Assert.Equal({"Login to the License Server"}, Shown)
        Assert.False(Ok)
        Assert.Equal({"Authentication failure"}, Said)
        Assert.False(L.User.Seller.IsSeller)
        Dim Stored = GetSetting(App.Domain, "UserData", "UserId", "")
        Assert.NotEqual("", Stored)
        Assert.DoesNotContain("seller", Stored)
        Assert.Equal("-1", GetSetting(App.Domain, "UserData", "KeepLg", ""))

        ' The next login starts from the kept entries; a cancel asks no server.
        Dim Kept As (String, String, Boolean)
        WorkDialog(Sub() Said = Messages(Sub() Ok = L.LoginAsSeller()),
                   Sub(F)
                       Dim Login = CType(F, Client.FormLogin)
                       Kept = (Login.txUserId.Text, Login.txPassword.Text, Login.chKeepPW.Checked)
                       Login.bCancel.PerformClick()
                   End Sub)
        Assert.Equal(("seller", "secret", True), Kept)
        Assert.False(Ok)
        Assert.Empty(Said)
    End Sub


    ''' <summary>The licence server's side: a LicenseServer on 012's TCP server (127.0.0.1), in a domain of its own.</summary>
    Public Class LicenseServerDomain
        Inherits MarshalByRefObject
        Private Service As cc.NorlaRix.Remoting.TCP.TcpService

        Public Sub Start(Port As Integer)
            cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
            cc.NorlaRix.License.Licenser(Of cc.NorlaRix.License.Licenser).LicenseKey = "00000000-0000-0000-0000-000000000000"
            cc.NorlaRix.Data.Licenser.Validate()
            cc.NorlaRix.License.Licenser.Validate()
            Dim Settings As New cc.NorlaRix.Remoting.TCP.TcpSettings With {.ServerName = "127.0.0.1", .PortNumber = Port, .IsServerMode = True}
            Dim Info As New cc.NorlaRix.Remoting.TCP.TcpServiceInfo(Settings, False)
            Info.WellKnownTypes("NorlaRix.License.Server") = GetType(LicenseServer)
            Service = New cc.NorlaRix.Remoting.TCP.TcpService(Info)
            Service.StartServer()
        End Sub

        Public Sub [Stop]()
            Service.StopServer()
        End Sub

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

    ''' <summary>A program whose licensing asks the TCP licence server (ServiceClient), in a domain of its own.</summary>
    Public Class LicenseClientDomain
        Inherits MarshalByRefObject

        Public Function StartUp(Port As Integer, BaseDir As String) As (Server.LicensingStates, String())
            cc.NorlaRix.Application.LanguageId = cc.World.LanguageIds.English
            Dim App = NewApplication(BaseDir)
            Dim L As New Design.Licenser(App, New ServiceClient.TcpLicenseServiceInfo With {.TcpPort = Port, .TcpURL = "127.0.0.1", .TcpTimeOut = 6})
            Dim State As Server.LicensingStates
            Dim Said = Messages(Sub() State = L.StartUp("Customer", "pw"))
            Return (State, Said.ToArray)
        End Function

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

    Private Shared Function NewDomain(Of T)(Name As String, ByRef Domain As AppDomain) As T
        Domain = AppDomain.CreateDomain(Name, Nothing, New AppDomainSetup With {.ApplicationBase = Path.GetDirectoryName(GetType(T).Assembly.Location)})
        Return CType(Domain.CreateInstanceAndUnwrap(GetType(T).Assembly.FullName, GetType(T).FullName), T)
    End Function

    ''' <summary>
    ''' Job 7: the program asks the LicenseServer on the TCP server for the shared licence; the server's
    ''' own login (its placeholder password) refuses, so the program stays in its demo phase and says so.
    ''' </summary>
    <Fact>
    Sub SharedLicenceIsAskedOfTheTcpLicenceServer()
        Dim Port = Remoting012TcpTests.FreePort()
        Dim ServerDomain As AppDomain = Nothing, ClientDomain As AppDomain = Nothing
        Dim Host = NewDomain(Of LicenseServerDomain)("LicenseServer" & Port, ServerDomain)
        Host.Start(Port)
        Try
            Dim Client = NewDomain(Of LicenseClientDomain)("LicenseClient" & Port, ClientDomain)
            Dim Result = Client.StartUp(Port, NewTempDir("license011tcp"))
            Assert.Equal(Server.LicensingStates.AfterInstall, Result.Item1)
            Assert.Equal({"License Server Error: Missing User Permission"}, Result.Item2)
        Finally
            If ClientDomain IsNot Nothing Then AppDomain.Unload(ClientDomain)
            Host.Stop()
            AppDomain.Unload(ServerDomain)
        End Try
    End Sub

End Class
