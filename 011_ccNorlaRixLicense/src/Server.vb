Imports cc.NorlaRix
Imports cc.NorlaRix.Text.Time
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Text
Imports cc.NorlaRix.Security
Imports cc.NorlaRix.License.LicService
Imports cc.Country.Language
Imports cc.NorlaRix.Text.Texts
Imports cc.NorlaRix.Time

<Serializable()> _
Partial Public NotInheritable Class Server
    Inherits MarshalByRefObject

#Region " Fields "
    ''' <summary>
    ''' Cached licensing data for this machine. A non-empty User.Id marks it as loaded, and InitFile
    ''' clears it.
    ''' </summary>
    Private FileData As LicensingFileData
    Friend LicApplication As ApplicationData
    ''' <summary>
    ''' Set by the parameterless constructor. While it is set, box reads and writes throw and
    ''' WebClient refuses to run, until ServerLogin clears it.
    ''' </summary>
    Private Locked As Boolean
    ''' <summary>
    ''' Only the TCP constructor creates this. Without it, LiceseServer finds no server for an
    ''' ordinary customer.
    ''' </summary>
    Private ServiceClient As ServiceClient
    Private mLiceseServer As LicenseServer
#End Region

#Region " Main Properties Date"
    ''' <summary>
    ''' Get or Set the Main Licensing Date for the local Machine
    ''' </summary>
    Public Property LicensingData() As LicensingFileData
        Get
            Dim Seller As SellerData = User.Seller
            Dim Result As LicensingFileData
            ' Sellers get an empty structure. They work with other machines' files through the
            ' File and DataBox overloads.
            If Seller.IsSeller Then Return Result

            ' The cache counts only after a load under a logged-in user, because LicFileData
            ' copies the current User, including mId, into the result.
            If FileData.User.Id <> "" Then Return FileData

            Dim LicFile As File = GetLicenseFile()
            If LicFile.IsEmpty Then
                ' The licence server is consulted only when no local licence file exists, the
                ' feature is enabled, and this instance is not the server itself.
                If LicApplication.EnableLicenseServer And Not User.IsLicenseServer Then
                    If LiceseServer() IsNot Nothing Then
                        If GetLicenseFromServer() Then
                            MatchLicense(FileData)
                            Return FileData
                        End If
                    End If
                End If
                ' Without a licence, the registration file is read instead.
                LicFile = GetRegistrationFile()
            End If
            Result = LicensingData(LicFile)
            Result.File = LicFile
            ' Hardware matching may set IsMatching, push the licence to the server, or lock the
            ' data. It must run before the result is cached.
            MatchLicense(Result)
            FileData = Result
            Return Result
        End Get
        Set(ByVal value As LicensingFileData)
            Dim LicFile As File = GetLicenseFile()
            ' A licence file is never overwritten through this property. Only the registration
            ' file is written. For sellers GetLicenseFile returns Nothing, and so does
            ' GetRegistrationFile, so the write below does nothing.
            If LicFile IsNot Nothing AndAlso Not LicFile.IsEmpty Then Return
            LicFile = GetRegistrationFile()
            LicensingData(LicFile) = value
            FileData = value
            If value.HasLicense Then
                LicApplication.mLicensingState = LicensingStates.Licensed
            Else
                ' Without a licence, the state is recomputed from the files, which also reloads
                ' the cached data.
                LicApplication.mLicensingState = LicensingState()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get or Set the LicensingData of other machine or user
    ''' </summary>
    Public Property LicensingData(ByVal File As File) As LicensingFileData
        Get
            ' A Nothing file yields a default structure. A file that does not exist is read as an
            ' empty box, so all fields come back at their defaults.
            If File Is Nothing Then Exit Property
            Dim FileBox As DataBox
            If File.Exists Then
                FileBox = New DataBox("Licensing", CType(File, FileId).LongName, Crypter())
            Else
                FileBox = New DataBox("Licensing")
            End If
            Return LicensingData(FileBox)
        End Get
        Set(ByVal value As LicensingFileData)
            If File Is Nothing Then Exit Property
            If User.Seller.IsSeller Then
                ' Sellers may not write files located directly in the licensing base directory.
                ' The directory paths are compared case-insensitively.
                If CType(CType(File, FileId).Dir, FileId).LongName.ToLower = CType(LicenseMaster.BaseDir, FileId).LongName.ToLower Then Exit Property
            End If
            ' Opening the existing file first keeps any box content that the section setters do
            ' not overwrite.
            Dim FileBox As New DataBox("Licensing", CType(File, FileId).LongName, Crypter())
            LicensingData(FileBox) = value
            FileBox.SaveToFile()
        End Set
    End Property
#End Region

#Region " Main Properties Box "
    ''' <summary>
    ''' Getting the LicensingData Object Conne cted to the Box-Object
    ''' </summary>
    Public Property LicensingData(ByVal FileBox As DataBox) As LicensingFileData
        Get
            If Locked Then Throw New System.Exception("Missing User Permission")
            Dim IsLocked As Boolean
            Dim Seller As SellerData = User.Seller
            If Seller.IsSeller Then
                Dim mFileDomain As String = FileBox.Value("Domain")
                ' Sellers accept any application of their own domain, while customers accept only
                ' their own application id. A foreign, non-empty file is set aside and replaced by
                ' an empty box.
                If mFileDomain <> LicApplication.Domain And Not FileBox.IsEmpty Then
                    Dim WrongFile As New File(CType(FileBox.File, FileId).LongName)
                    FileBox = New DataBox("Empty")
                    ' Forces pending collection and finalization, so the discarded box object is
                    ' finalized before the file is renamed.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    ' The foreign id becomes a prefix. A file "x" from application "Other" becomes
                    ' "Other-x", so it is no longer found under its expected name.
                    WrongFile.Rename(mFileDomain & "-" & CType(WrongFile, DataPath).Name)
                    IsLocked = True
                End If
            Else
                Dim mFileAppId As String = FileBox.Value("AppId")
                If mFileAppId <> LicApplication.Id And Not FileBox.IsEmpty Then
                    Dim WrongFile As New File(CType(FileBox.File, FileId).LongName)
                    FileBox = New DataBox("Empty")
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    WrongFile.Rename(mFileAppId & "-" & CType(WrongFile, DataPath).Name)
                    IsLocked = True
                End If
            End If
            Dim LicFileData As LicensingFileData = Me.LicFileData(FileBox)
            Dim AppData As ApplicationData = LicAppData(FileBox.Box("Application"))

            If User.Seller.IsSeller Then
                LicFileData.Application = AppData
            Else
                ' Customers always see the configured application description. Only the version
                ' and build come from the file.
                LicFileData.Application = LicApplication
                LicFileData.Application.Version = AppData.Version
                LicFileData.Application.Build = AppData.Build
            End If

            LicFileData.Seller = LicSeller(FileBox.Box("Seller"))
            LicFileData.Customer = LicCustomer(FileBox.Box("Customer"))
            LicFileData.Registration = LicRegistration(FileBox.Box("Registration"))
            LicFileData.License = LicLicense(FileBox.Box("License"))
            ' A customer's licensed file is reported as Locked. An unmatched or foreign file is
            ' locked too.
            If Not User.Seller.IsSeller And LicFileData.HasLicense Then IsLocked = True

            LicFileData.mLocked = IsLocked
            If Not User.Seller.IsSeller Then
                ' Reading a file as a customer also updates the application's licensing state.
                LicApplication.mLicensingState = LicensingState(LicFileData)
            End If

            Return LicFileData
        End Get
        Set(ByVal value As LicensingFileData)
            If Locked Then Throw New System.Exception("Missing User Permission")
            Dim LicData As LicensingFileData = value
            ' Sections are written in a fixed order: header, application, seller, customer,
            ' registration, licence. The LicLicense setter ignores non-sellers, so a customer's
            ' save leaves the existing License box unchanged.
            LicFileData(FileBox) = LicData
            Dim Seller As SellerData = User.Seller
            If Seller.IsSeller Then
                LicAppData(FileBox.Box("Application")) = LicData.Application
            Else
                LicApplication.Version = LicData.Application.Version
                LicApplication.Build = LicData.Application.Build
                LicAppData(FileBox.Box("Application")) = LicApplication
            End If

            LicSeller(FileBox.Box("Seller")) = LicData.Seller
            LicCustomer(FileBox.Box("Customer")) = LicData.Customer
            LicRegistration(FileBox.Box("Registration")) = LicData.Registration
            Dim L As LicenseData = LicData.License
            Dim B As DataBox = FileBox.Box("License")
            LicLicense(B) = L
        End Set
    End Property
#End Region

#Region " LicFileData "
    Private Property LicFileData(ByVal Box As DataBox) As LicensingFileData
        Get
            ' AppId comes from the configured application, not from the file. User is the
            ' currently logged-in user.
            Return New LicensingFileData With _
                    {.Id = Box.Value("Id"), _
                    .Domain = Box.Value("Domain"), _
                    .AppId = LicApplication.Id, _
                    .User = User, _
                    .Date = Box.DateValue("Date"), _
                    .ChangeDate = Box.DateValue("ChangeDate")}
        End Get
        Set(ByVal value As LicensingFileData)
            ' Value is a ByVal copy, so the generated Id and the date stamps below reach the box
            ' but not the caller's structure.
            If value.Id = "" Then
                Dim ID As Guid = Guid.NewGuid()
                value.Id = ID.ToString
            End If
            Box.Value("Id") = value.Id
            ' Domain and AppId are always taken from the configured application, whatever the
            ' value says.
            Box.Value("Domain") = LicApplication.Domain
            Box.Value("AppId") = LicApplication.Id
            ' The first save stamps Date. Every later save stamps ChangeDate instead.
            If value.Date = Date.MinValue Then
                value.Date = Now
            Else
                value.ChangeDate = Now
            End If
            Box.DateValue("Date") = value.Date
            Box.DateValue("ChangeDate") = value.ChangeDate
        End Set
    End Property
#End Region

#Region " LicApplication "
    Private Property LicAppData(ByVal Box As DataBox) As ApplicationData
        Get
            ' Starts from a copy of the configured application, so flags, defaults and the
            ' component list reference come from it. Only the identity and version fields are
            ' replaced from the box.
            Dim AppData As ApplicationData = LicApplication
            With AppData
                .UniqueId = Box.GuidValue("UniqueId")
                .Domain = Box.Value("Domain")
                .Id = Box.Value("Id")
                .Name = Box.Value("Name")
                .Version = Box.TextValue("Version")
                .Build = Box.TextValue("Build")
                If .Version = "" Then
                    .Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
                    .Build = My.Application.Info.Version.Build
                End If
            End With
            Return AppData
        End Get
        Set(ByVal value As ApplicationData)
            ' The box is cleared first, so keys not rewritten below disappear, including old
            ' component boxes.
            Box.Clear()
            If value.UniqueId = Guid.Empty Then
                value.UniqueId = LicApplication.UniqueId
            End If
            Box.GuidValue("UniqueId") = value.UniqueId
            Box.Value("Domain") = value.Domain
            Box.Value("Id") = value.Id
            Box.Value("Name") = value.Name
            If value.Version = "" Then
                Box.TextValue("Version") = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
                Box.TextValue("Build") = My.Application.Info.Version.Build
            Else
                Box.TextValue("Version") = value.Version
                Box.TextValue("Build") = value.Build
            End If
            AddApplicationComponentBox(Box.Box("Components"), value.Components)
        End Set
    End Property

    Private Sub AddApplicationComponentBox(ByVal Box As DataBox, ByVal Components As ApplicationComponents)
        If Components Is Nothing Then Exit Sub
        Dim ComponentBox As DataBox
        For Each Component As AppComponentData In Components
            ' Each component is written to a child box named by a fresh Guid, so box names change
            ' on every save. The component's Id is stored as a value.
            ComponentBox = Box.Box(Guid.NewGuid.ToString)
            ComponentBox.Value("Name") = Component.Text
            ComponentBox.Value("Id") = Component.Id
            ComponentBox.BooleanValue("Default") = Component.IsDefault
            AddApplicationComponentBox(ComponentBox.Box("Components"), Component.Components)
        Next
    End Sub

    ''' <summary>
    ''' Reads back the tree written by AddApplicationComponentBox, taking Id and Default from each
    ''' child box and recursing into its "Components" box. The Name text is not read back.
    ''' </summary>
    Private Sub GetApplictionComponents(ByVal Components As ApplicationComponents, ByVal Box As DataBox)
        Components.Clear()
        If Box.Boxes.Count Then
            Dim ComponentBox As DataBox
            Dim Component As AppComponentData
            For Each ComponentBox In Box.Boxes
                Component = New AppComponentData
                Component.Id = ComponentBox.Value("Id")
                Component.IsDefault = ComponentBox.BooleanValue("Default")
                Components.Add(Component)
                GetApplictionComponents(Component.Components, ComponentBox.Box("Components"))
            Next
        End If
    End Sub
#End Region

#Region " LicSeller "
    Private Property LicSeller(ByVal Box As DataBox) As SellerData
        Get
            ' Only Id, Name, Telefon and Email are persisted. Internet is not stored in the file.
            Return New SellerData With {.Id = Box.Value("Id"), .Name = Box.Value("Name"), _
              .Telefon = Box.Value("Telefon"), .Email = Box.Value("Email")}
        End Get
        Set(ByVal value As SellerData)
            Box.Value("Id") = value.Id
            Box.Value("Name") = value.Name
            Box.Value("Telefon") = value.Telefon
            Box.Value("Email") = value.Email
        End Set
    End Property
#End Region

#Region " LicCustomer "
    Private Property LicCustomer(ByVal Box As DataBox) As CustomerData
        Get
            Return New CustomerData With {.Id = Box.Value("Id"), .Name = Box.Value("Name"), _
              .Name2 = Box.Value("Name2"), .Address = Box.Value("Address"), .Zip = Box.Value("Zip"), _
              .City = Box.Value("City"), .Country = Box.Value("Country"), _
              .Language = Box.Value("Language"), .UserType = Box.Value("UserType"), _
              .VATId = Box.Value("VATId"), .TaxNumber = Box.Value("TaxNumber"), _
              .Telefon = Box.Value("Telefon"), .Email = Box.Value("Email"), .Note = Box.Value("Note"), _
              .UserName = Box.Value("UserName")}
        End Get
        Set(ByVal value As CustomerData)
            ' A customer without an Id gets a new Guid when it is saved.
            If value.Id = "" Then value.Id = Guid.NewGuid.ToString
            Box.Value("Id") = value.Id
            Box.Value("Name") = value.Name
            Box.Value("Name2") = value.Name2
            Box.Value("Address") = value.Address
            Box.Value("Zip") = value.Zip
            Box.Value("City") = value.City
            Box.Value("Country") = value.Country
            Box.Value("Language") = value.Language
            Box.Value("UserType") = value.UserType
            Box.Value("VATId") = value.VATId
            Box.Value("TaxNumber") = value.TaxNumber
            Box.Value("UserName") = value.UserName
            Box.Value("Telefon") = value.Telefon
            Box.Value("Email") = value.Email
            Box.Value("Note") = value.Note
        End Set
    End Property
#End Region

#Region " LicRegistration "
    Private Property LicRegistration(ByVal Box As DataBox) As RegistrationData
        Get
            Dim RegistrationData As New RegistrationData
            With RegistrationData
                .Id = Box.Value("Id")
                .Date = Box.DateValue("Date")
                .ChangeDate = Box.DateValue("ChangeDate")
                .Intention = Box.IntegerValue("Intention")
                ' From here on, Box refers to the "Machine" sub-box.
                Box = Box.Box("Machine")
                .Machine.MachineName = Box.Value("MachineName")
                .Machine.WorkstationId = Box.Value("WorkstationId")
                If .Machine.WorkstationId = "" Then _
                    .Machine.WorkstationId = Environment.MachineName & "\" & Environment.UserName
                .Machine.OSVerion = Box.Value("OSVerion")
                If .Machine.OSVerion = "" Then _
                    .Machine.OSVerion = Environment.OSVersion.ToString
                .Machine.Domain = Box.Value("Domain")
                .Machine.WindowsInstallDate = Box.Value("WindowsInstallDate")
                .Machine.WindowsSerialNumber = Box.Value("WindowsSerialNumber")
                .Machine.BootDiskId = Box.Value("BootDiskId")
                .Machine.MACAddress = Box.Value("MACAddress")
                .Machine.MainBoard = Box.Value("MainBoard")
                .Machine.ProcessorId = Box.Value("ProcessorId")
            End With
            Return RegistrationData
        End Get
        Set(ByVal value As RegistrationData)
            Dim HWInfo As New HWInfo
            If value.Id = "" Then
                Dim ID As Guid = Guid.NewGuid()
                value.Id = ID.ToString
            End If
            Box.Value("Id") = value.Id
            ' Date is stamped on the first save. ChangeDate is updated only on customer saves, so
            ' seller edits keep the customer's last change time.
            If value.Date = Date.MinValue Then
                value.Date = Now
            ElseIf Not User.Seller.IsSeller Then
                value.ChangeDate = Now
            End If
            Box.DateValue("Date") = value.Date
            Box.DateValue("ChangeDate") = value.ChangeDate
            Box.Value("Intention") = value.Intention.ToString
            Box = Box.Box("Machine")
            ' On the customer's own machine, the fingerprint is rebuilt from the current hardware
            ' and stored only as hashes. Any passed-in values are ignored, and Domain is not
            ' written in this branch.
            If Not User.Seller.IsSeller Then
                Box.Value("MachineName") = Environment.MachineName
                If value.Machine.WorkstationId = "" Then _
                    value.Machine.WorkstationId = Environment.MachineName & "\" & Environment.UserName
                Box.Value("WorkstationId") = value.Machine.WorkstationId
                If value.Machine.OSVerion = "" Then _
                    value.Machine.OSVerion = Environment.OSVersion.ToString
                Box.Value("OSVerion") = value.Machine.OSVerion
                Box.Value("WindowsInstallDate") = HashInfo(HWInfo.WindowsInstallDate)
                Box.Value("WindowsSerialNumber") = HashInfo(HWInfo.WindowsSerialNumber)
                Box.Value("BootDiskId") = HashInfo(HWInfo.BootDiskId)
                Box.Value("MACAddress") = HashInfo(HWInfo.MACAddress)
                Box.Value("MainBoard") = HashInfo(HWInfo.MainBoard)
                Box.Value("ProcessorId") = HashInfo(HWInfo.ProcessorId)
            Else
                Box.Value("MachineName") = value.Machine.MachineName
                Box.Value("WorkstationId") = value.Machine.WorkstationId
                Box.Value("OSVerion") = value.Machine.OSVerion
                Box.Value("Domain") = value.Machine.Domain
                Box.Value("WindowsInstallDate") = value.Machine.WindowsInstallDate
                Box.Value("WindowsSerialNumber") = value.Machine.WindowsSerialNumber
                Box.Value("BootDiskId") = value.Machine.BootDiskId
                Box.Value("MACAddress") = value.Machine.MACAddress
                Box.Value("MainBoard") = value.Machine.MainBoard
                Box.Value("ProcessorId") = value.Machine.ProcessorId
            End If
        End Set
    End Property
#End Region

#Region " LicLicense "
    Private Property LicLicense(ByVal Box As DataBox) As LicenseData
        Get
            Dim LicenseData As New LicenseData
            With LicenseData
                .Id = Box.Value("Id")
                .Date = Box.DateValue("Date")
                .ChangeDate = Box.DateValue("ChangeDate")
                .LicenseType = Box.EnumFromValue(Of LicenseTypes)("LicenseType")
                .NumberOfLicenses = Box.IntegerValue("NumberOfLicenses")
                .BeginDate = Box.DateValue("BeginDate")
                .EndDate = Box.DateValue("EndDate")
                .RenewalType = Box.EnumFromValue(Of RenewalTypes)("RenewalType")
                .NextNoticeDate = Box.DateValue("NextNoticeDate")
                .MonthsOfLocking = Box.IntegerValue("MonthsOfLocking")
                ' Any non-zero stored value reads as True. The setter stores True as -1.
                .Disabled = Box.IntegerValue("Disabled")
                ' Component licences are read with this licence as the fallback, so components
                ' without their own licence inherit it.
                LicComponentsFromBox(.Components, Box.Box("Components"), LicenseData)
            End With
            Return LicenseData
        End Get
        Set(ByVal value As LicenseData)
            Dim Seller As SellerData = User.Seller
            ' Only sellers can write licence data. For everyone else the License box stays exactly
            ' as it was in the file.
            If Not Seller.IsSeller Then Exit Property
            If value.Id = "" Then
                Dim ID As Guid = Guid.NewGuid()
                value.Id = ID.ToString
            End If
            Box.Value("Id") = value.Id
            If value.Date = Date.MinValue Then
                value.Date = Now
            ElseIf User.Seller.IsSeller Then
                value.ChangeDate = Now
            End If
            Box.DateValue("Date") = value.Date
            Box.DateValue("ChangeDate") = value.ChangeDate
            Box.Value("LicenseType") = value.LicenseType.ToString
            Box.IntegerValue("NumberOfLicenses") = value.NumberOfLicenses
            Box.DateValue("BeginDate") = value.BeginDate
            Box.DateValue("EndDate") = value.EndDate
            Box.Value("RenewalType") = value.RenewalType.ToString
            Box.DateValue("NextNoticeDate") = value.NextNoticeDate
            Box.IntegerValue("MonthsOfLocking") = value.MonthsOfLocking
            Box.IntegerValue("Disabled") = value.Disabled
            LicComponentsToBox(value.Components, Box.Box("Components"), value)
        End Set
    End Property

    Private Sub LicComponentsFromBox(ByVal Components As LicenseComponents, _
            ByVal ComponentsBox As DataBox, ByVal License As LicenseData)
        Components.Clear()
        Dim LicComponent As LicComponentData
        For Each ComponentBox As DataBox In ComponentsBox.Boxes
            LicComponent = New LicComponentData
            ' The component id is the child box's name, as written by LicComponentsToBox.
            LicComponent.Id = ComponentBox.Name
            LicComponent.Name = ComponentBox.Value("Name")
            If ComponentBox.Boxes.Contains("License") Then
                ' A component has its own licence only if its stored count is positive. Otherwise
                ' it inherits the parent licence. With a parent of 5 licences and no component
                ' License box, the component also shows 5.
                If ComponentBox.Box("License").IntegerValue("NumberOfLicenses") > 0 Then
                    LicComponent.License = LicLicense(ComponentBox.Box("License"))
                Else
                    LicComponent.License = License
                End If
            Else
                LicComponent.License = License
            End If
            Components.Add(LicComponent)
        Next
    End Sub

    Private Sub LicComponentsToBox(ByVal Components As LicenseComponents, _
            ByVal ComponentsBox As DataBox, ByVal License As LicenseData)
        ' Clearing first drops components removed from the list.
        ComponentsBox.Clear()
        Dim LicenseBox As DataBox
        For Each LicComponent As LicComponentData In Components
            LicenseBox = ComponentsBox.Box(LicComponent.Id)
            LicenseBox.Value("Name") = LicComponent.Name
            ' Only components with their own positive count get a License box, which matches the
            ' inheritance rule on reading.
            If LicComponent.License.NumberOfLicenses > 0 Then
                LicLicense(LicenseBox.Box("License")) = LicComponent.License
            End If
        Next
    End Sub
#End Region

#Region " Constructors "
    Public Sub New(ByVal Application As ApplicationData, ByVal Url As String)
        ' When validation fails, the instance keeps empty application data and no Url.
        If Not Licenser.Validate() Then Exit Sub
        LicApplication.mEnableLicenseServer = False
        LicApplication = Application
        Me.Url = Url
    End Sub

    Public Sub New(ByVal Application As ApplicationData, ByVal Url As String, ByVal TcpLicenseServiceInfo As ServiceClient.TcpLicenseServiceInfo)
        Me.New(Application, Url)
        Dim CanStart As Boolean = True
        If Not Licenser.Validate() And CanStart Then Exit Sub
        LicApplication.mEnableLicenseServer = True
        ' The client to the TCP licence server is created once, here. LiceseServer connects
        ' through it later.
        ServiceClient = New ServiceClient(TcpLicenseServiceInfo.TcpPort, TcpLicenseServiceInfo.TcpURL, TcpLicenseServiceInfo.TcpTimeOut)
    End Sub

    Public Sub New()
        If Not Licenser.Validate() Then Exit Sub
        ' Until ServerLogin succeeds, an instance created this way cannot read or write licensing
        ' boxes or use the web client.
        Locked = True
    End Sub
#End Region

#Region " LicenseServer "
    Private Function LiceseServer() As LicenseServer
        ' And and AndAlso have equal precedence and are evaluated left to right. The function
        ' gives up only when there is no client and the user is neither a licence server nor a
        ' seller.
        If ServiceClient Is Nothing And Not User.IsLicenseServer AndAlso Not User.Seller.IsSeller Then Exit Function
        Try ' for the case if the sever has stoped
            ' Reuses the existing connection. A missing or dropped server throws, and the
            ' exception is swallowed so a new connection can be tried.
            If mLiceseServer.IsConnected Then Return mLiceseServer
        Catch ex As Exception
        End Try
        Try
            If ServiceClient.IsConnected Then
                If ServiceClient.Server IsNot Nothing Then
                    mLiceseServer = ServiceClient.Server
                    ' Each fresh connection is told this application's domain and id before it is
                    ' returned.
                    mLiceseServer.SetAppId(LicApplication.Domain, LicApplication.Id)
                    Return mLiceseServer
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region " Crypter / WebClient "
    Private mCrypter As Crypt
    ''' <summary>
    ''' The key is built from the application domain on first use and then cached. A later domain
    ''' change, as in ServerLogin, does not change it, so domain changes must happen before the
    ''' first file access.
    ''' </summary>
    Private Function Crypter() As Crypt
        If mCrypter Is Nothing Then
            Dim Key As New Crypt.CrypterKey("NorlaRix.License", LicApplication.Domain & "CRYPTER_SALT_PLACEHOLDER")
            mCrypter = New Crypt(Key)
        End If
        Return mCrypter
    End Function

    Private mWebClient As WebClient
    Private Function WebClient() As WebClient
        If User.UserId = "" Or Locked Then Throw New System.Exception("Missing user login")
        ' Cached per user. The login methods reset it to Nothing so that the next call uses the
        ' new credentials.
        If mWebClient Is Nothing Then mWebClient = New WebClient(Url, User)
        Return mWebClient
    End Function
#End Region

#Region " Login "
    Private Url As String
    Private User As UserData

    Public Function CustomerLogin(ByRef User As Server.UserData) As Boolean
        ' Customers are not checked against any service. Only non-empty credentials are required,
        ' and without them the result is False and nothing changes.
        If User.UserId <> "" And User.Password > "" Then
            InitUser(User)
            User.mId = "Customer"
            User.mAccount = "Customer"
            ' Seller contact data for customers comes from the seller section of the local licence
            ' or registration file.
            If Not User.IsLicenseServer Then GetSellerIdForCustomer(User)
            Me.User = User
            mWebClient = Nothing
            Return True
        End If
    End Function

    Public Function ServerLogin(ByRef User As Server.UserData, ByVal AppId As String) As Boolean
        ' The fixed server credentials adopt the user's domain and the given id, unlock the
        ' instance, and then continue as a customer login flagged as licence server.
        If User.UserId = "TCP-Server" And User.Password = "SERVER_PASSWORD_PLACEHOLDER" Then
            LicApplication.Domain = User.Domain
            LicApplication.Id = AppId
            User.mIsLicenseServer = True
            Locked = False
            Return CustomerLogin(User)
        End If
    End Function

    Public Function Authenticate(ByRef User As Server.UserData) As Boolean
        User.Domain = LicApplication.Domain
        User.mAppId = LicApplication.Id
        ' The user must be stored before calling WebClient, because the client is built from
        ' Me.User. Dropping the cached client forces a new one with these credentials.
        Me.User = User
        mWebClient = Nothing
        If User.UserId = "" Or User.Password = "" Then Return False
        If Me.WebClient().Authenticate Then
            InitUser(User)
            Dim UserInfos As UserAccountData = Me.WebClient().GetUserAccount
            If UserInfos IsNot Nothing Then
                User.mId = UserInfos.Id
                User.mAccount = UserInfos.Account
                User.mIsAdministrator = User.mAccount = "Administrator"
                ' Administrators also count as sellers.
                User.mSeller.mIsSeller = User.mAccount = "Seller" Or User.IsAdministrator
                Dim Seller As SellerId = UserInfos.Seller
                If Seller IsNot Nothing Then
                    User.mSeller.Id = Seller.Id
                    User.mSeller.Name = Seller.Name
                    User.mSeller.Telefon = Seller.Telefon
                    User.mSeller.Email = Seller.Email
                    ' A seller account with no seller record Id is treated as an ordinary account.
                    If Seller.Id = "" Then User.mSeller.mIsSeller = False
                End If
            End If
            Me.User = User
            mWebClient = Nothing
            Return True
        End If
    End Function

    Private Sub InitUser(ByRef User As Server.UserData)
        User.mId = ""
        User.Domain = LicApplication.Domain
        User.mAppId = LicApplication.Id
        User.mAccount = "Customer"
        ' Resets the seller to a default structure, clearing IsSeller.
        User.mSeller = Nothing
    End Sub
#End Region

#Region " CheckForUpdate "
    Public Function CheckForUpdate() As Boolean
        If User.Seller.IsSeller Then
            Dim UpdateDir As Dir = LicenseMaster.BaseDir
            ' Sellers running from a directory named "Debug" never check for updates. The result
            ' is False whenever no check is made.
            If CType(UpdateDir, DataPath).Name = "Debug" Then Return False
            UpdateDir = UpdateDir.Dir("Update")
            If UpdateDir.Create() Then
                Return Me.WebClient().CheckForUpdate(UpdateDir)
            End If
        End If
    End Function
#End Region

#Region " GetSellerIdForCustomer "
    Private Sub GetSellerIdForCustomer(ByRef User As Server.UserData)
        User.mSeller.Id = ""
        User.mSeller.Name = ""
        User.mSeller.Telefon = ""
        User.mSeller.Email = ""
        Dim File As File = GetLicenseFile()
        ' Prefers the licence file and falls back to the registration file. When neither exists,
        ' the seller fields stay empty.
        If Not File.Exists Then File = GetRegistrationFile()
        If File.Exists Then
            Dim Box As New DataBox("Licensing", CType(File, FileId).LongName, Crypter())
            Box = Box.Box("Seller")
            User.mSeller.Id = Box.Value("Id")
            User.mSeller.Name = Box.Value("Name")
            User.mSeller.Telefon = Box.Value("Telefon")
            User.mSeller.Email = Box.Value("Email")
        End If
    End Sub
#End Region

#Region " GetSellerIds "
    Public Function GetSellerIds() As SellerId()
        Return Me.WebClient().GetSellerIds
    End Function
#End Region

#Region " HashInfo "
    Public ReadOnly Property HashInfo(ByVal Text As String) As String
        Get
            ' Stored fingerprint fields are produced here and compared against fresh values in
            ' MatchLicense, so both sides must go through this same function.
            Return Crypt.Hash.GetHashCode(Text)
        End Get
    End Property
#End Region

#Region " SendRegistrationFileOpen "
    Public Sub SendRegistrationFileOpen()
        ' The pattern uses the application id with dots turned into underscores. App id "My.App"
        ' and seller "S1" give "My_App.Registration.S1*.Xml".
        Dim FileSpec As String = LicApplication.Id.Replace(".", "_") & ".Registration." & User.Seller.Id & "*.Xml"
        Dim File As New File(FileSpec)
        File.OpenFile(FileSpec, True)
    End Sub
#End Region

#Region " SendRegistration "
    Public Function SendRegistration() As SendResults
        Dim Registration As File = GetRegistrationFile()
        ' Without a registration file, nothing is sent and the default SendResults value is
        ' returned.
        If Not Registration.IsEmpty Then
            Dim RegistrationData As LicensingFileData = LicensingData(Registration)
            Return SendRegistration(Registration, XmlArgs(RegistrationData))
        End If
    End Function

    Public Function SendRegistration(ByVal FileData As LicensingFileData) As SendResults
        Dim WebFileName As String = WebFileNameOf("Registration", FileData)
        Dim TmpFile As File = File.TempFile
        ' Writing through LicensingData(File) encrypts the data and stamps ids and dates. The
        ' temporary file is deleted after sending.
        LicensingData(TmpFile) = FileData
        Dim CustomerRes As SendResults = WebClient.SendRegistration(TmpFile, WebFileName, XmlArgs(FileData))
        TmpFile.Delete()
        Return CustomerRes
    End Function

    Public Function SendRegistration(ByVal File As File, ByVal XmlArgs As String) As SendResults
        Dim FileData As LicensingFileData = LicensingData(File)
        Dim WebFileName As String = WebFileNameOf("Registration", FileData)
        Return WebClient.SendRegistration(File, WebFileName, XmlArgs)
    End Function

    ''' <summary>
    ''' Plain summary fields sent alongside the encrypted file. Key names must match what the web
    ''' service expects.
    ''' </summary>
    Private Function XmlArgs(ByVal FileData As LicensingFileData) As String
        Dim XmlArgsBox As New DataBox("XmlArgs")
        XmlArgsBox.TextValue("SellerName") = FileData.Seller.Name
        XmlArgsBox.TextValue("Domain") = FileData.Domain
        XmlArgsBox.TextValue("ApplicationName") = FileData.Application.Name
        XmlArgsBox.TextValue("CustomerName") = FileData.Customer.Name
        XmlArgsBox.TextValue("CustomerName2") = FileData.Customer.Name2
        XmlArgsBox.TextValue("CustomerAddress") = FileData.Customer.Address
        XmlArgsBox.TextValue("CustomerZip") = FileData.Customer.Zip
        XmlArgsBox.TextValue("CustomerCity") = FileData.Customer.City
        XmlArgsBox.TextValue("CustomerCountry") = FileData.Customer.Country
        XmlArgsBox.TextValue("CustomerLanguage") = FileData.Customer.Language
        XmlArgsBox.TextValue("CustomerUserType") = FileData.Customer.UserType
        XmlArgsBox.TextValue("CustomerVATId") = FileData.Customer.VATId
        XmlArgsBox.TextValue("CustomerTaxNumber") = FileData.Customer.TaxNumber
        XmlArgsBox.TextValue("CustomerUserName") = FileData.Customer.UserName
        XmlArgsBox.TextValue("CustomerPhone") = FileData.Customer.Telefon
        XmlArgsBox.TextValue("CustomerEmail") = FileData.Customer.Email
        XmlArgsBox.TextValue("CustomerNote") = FileData.Customer.Note
        XmlArgsBox.TextValue("WorkstationId") = FileData.Registration.Machine.WorkstationId
        XmlArgsBox.TextValue("OSVerion") = FileData.Registration.Machine.OSVerion
        Return XmlArgsBox.ToXml
    End Function

    Public Function GetRegistrationFile() As File
        Return GetLicensingFile("Registration")
    End Function
#End Region

#Region " GetRegistrations "
    Public Function GetRegistrations() As LicenseWebFiles
        Return GetLicenseFiles("Registration", WebClient.GetRegistrations)
    End Function
#End Region

#Region " ImportRegistrationFile "
    Friend Function ImportRegistrationFile(ByVal File As File) As CustomerData
        Dim LicData As LicensingFileData = LicensingData(File)
        Return LicData.Customer
    End Function
#End Region

#Region " GetLicenseFile "
    Public Function GetLicenseFile() As File
        Return GetLicensingFile("License")
    End Function

    Public Function SendLicense(ByVal FileData As LicensingFileData) As SendResults
        Dim WebFileName As String = WebFileNameOf("License", FileData)
        Dim TmpFile As File = File.TempFile
        LicensingData(TmpFile) = FileData
        Dim CustomerRes As SendResults = WebClient.SendLicense(TmpFile, WebFileName, XmlArgs(FileData))
        TmpFile.Delete()
        Return CustomerRes
    End Function

    Public Function SaveLicenseToFile(ByVal WebFile As LicenseWebFile, ByVal File As File) As Boolean
        ' An existing target file is opened first. Its content is then replaced by the downloaded
        ' XML, decoded with the same crypter.
        Dim FileBox As New DataBox("Licensing", CType(File, FileId).LongName, Crypter())
        FileBox.FromXml(WebFile.FileContent, Crypter())
        Return FileBox.SaveToFile(CType(File, FileId).LongName)
    End Function

    Public Function GetLicense() As Boolean
        Dim FileData As LicensingFileData = LicensingData
        ' Needs both the customer id and the file id. Otherwise the result is False without
        ' contacting the service.
        If FileData.Customer.Id > "" And FileData.Id > "" Then
            Dim WebFile As File = FileData.File
            ' The download goes next to the current file, under the licence file name.
            CType(WebFile, DataPath).Name = FileNameOf("License")
            WebFile = WebClient.GetLicense(FileData.Customer.Id, FileData.Id, WebFile)
            If WebFile IsNot Nothing Then
                FileData = LicensingData
                ' The cache is cleared so that the freshly downloaded licence is read and
                ' hardware-matched again.
                InitFile()
                Me.FileData = LicensingData
                If Me.FileData.HasLicense Then
                    Dim RegFile As File = Application.BinDir.File(FileNameOf("Registration"))
                    ' Once a licence is present, the registration file is no longer needed and is
                    ' deleted.
                    RegFile.Delete()
                End If
                Return Me.FileData.HasLicense
            End If
        End If
    End Function

    Public Function GetLicense(ByVal FileData As LicensingFileData) As Boolean
        If FileData.Customer.Id > "" Then
            If FileData.Id > "" Then
                ' No download happens here. The argument only gates the call by its ids, and the
                ' local files are reloaded.
                FileData = LicensingData
                InitFile()
                Me.FileData = LicensingData
                If Me.FileData.HasLicense Then
                    Dim RegFile As File = Application.BinDir.File(FileNameOf("Registration"))
                    RegFile.Delete()
                End If
                Return Me.FileData.HasLicense
            End If
        End If
    End Function

    Public Function HasNewerLicense() As Boolean
        Dim FileData As LicensingFileData = LicensingData
        If FileData.Customer.Id > "" And FileData.Id > "" Then
            Dim File As File = FileData.File
            Dim WebFileId As WebFileId = WebClient.GetLicenseId(FileData.Customer.Id, FileData.Id)
            If WebFileId IsNot Nothing Then
                CType(File, DataPath).Name = FileNameOf("License")
                ' File.Verify compares the local licence file with the server's length and time.
                ' Any difference counts as a newer licence.
                Return Not File.Verify(WebFileId.Length, WebFileId.Time)
            End If
        End If
    End Function

    Public Function GetLicenses() As LicenseWebFiles
        Return GetLicenseFiles("License", WebClient.GetLicenses)
    End Function
#End Region

#Region " GetLicensingFile "
    Friend Sub InitFile()
        ' A default structure has an empty User.Id, so the next LicensingData read loads from
        ' disk. The state recomputation right after performs that load.
        FileData = Nothing
        LicApplication.mLicensingState = LicensingState()
    End Sub

    Private Function GetLicensingFile(ByVal Id As String) As File
        ' Sellers have no local licensing files. Callers must expect Nothing.
        If User.Seller.IsSeller Then Return Nothing
        Dim LongName As String = GetLongNameOf(Id)
        Return New File(LongName)
    End Function
#End Region

#Region " FileNameOf / GetLongNameOf "
    Private Function FileNameOf(ByVal Id As String) As String
        Dim BaseName As String = LicApplication.Domain & "." & LicApplication.Id
        ' Single-user licences add the user name. Domain "d", id "App" and user "u1" give
        ' "d.App.u1.License".
        If LicApplication.IsSingleUserLicense Then BaseName &= "." & My.Master.UserName
        BaseName &= "." & Id
        ' A licence-server instance uses its own ".Serviced" file names, separate from the client
        ' names.
        If User.IsLicenseServer Then BaseName &= ".Serviced"
        Return BaseName
    End Function

    Public Function GetLongNameOf(ByVal Id As String) As String
        Dim BaseDir As Dir = LicenseMaster.BaseDir
        Dim BaseName As String = FileNameOf(Id)
        Return BaseDir.FileDir & BaseName
    End Function

    Friend Sub SetAppId(ByVal Domain As String, ByVal AppId As String)
        If User.IsLicenseServer Then
            LicApplication.Domain = Domain
            LicApplication.Id = AppId
        End If
    End Sub

    Private Function WebFileNameOf(ByVal Id As String, ByVal LicData As LicensingFileData) As String
        ' Returns Nothing unless the file, seller and customer ids are all set. Dots inside the
        ' ids are replaced so that each id stays a single dot-separated name part.
        If LicData.Id = "" Or LicData.Seller.Id = "" Or LicData.Customer.Id = "" Then Return Nothing
        Dim FileId As New FileId(LicApplication.Domain.Replace(".", "_"))
        FileId.Ext = "Xml"
        FileId.NamePart(1, "."c) = Id
        FileId.NamePart(2, "."c) = LicData.Seller.Id.Replace(".", "-")
        FileId.NamePart(3, "."c) = LicData.Customer.Id.Replace(".", "_")
        FileId.NamePart(4, "."c) = LicData.Id.Replace(".", "_")
        FileId.CleanFileName()
        Return FileId.ShortName
    End Function
#End Region

#Region " GetLicenseFiles "
    Private Function GetLicenseFiles(ByVal Id As String, ByVal WebFiles As WebFile()) As LicenseWebFiles
        Dim LicenseWebFiles As New LicenseWebFiles
        If WebFiles IsNot Nothing Then
            Dim File As Dir = RegistrationDir
            Dim LicenseWebFile As LicenseWebFile
            Dim LicBox As DataBox
            For Each WebFile As WebFile In WebFiles
                LicenseWebFile = New LicenseWebFile
                ' Each downloaded file is decoded, parsed with this instance's crypter, and read
                ' through the box getter. The domain and application checks there therefore apply
                ' too.
                LicenseWebFile.FileContent = cc.NorlaRix.Text.Encoding.BytesToText(WebFile.Content)
                LicBox = New DataBox("Licensing")
                LicBox.FromXml(LicenseWebFile.FileContent, Crypter())
                LicenseWebFile.FileData = LicensingData(LicBox)
                ' Every entry, licence or registration, is given a local path in RegistrationDir
                ' under its web file name.
                If Not IsNothing(File) Then LicenseWebFile.FileData.File = File.File(WebFileNameOf(Id, LicenseWebFile.FileData))
                LicenseWebFiles.Add(LicenseWebFile)
            Next
        End If
        Return LicenseWebFiles
    End Function
#End Region

#Region " DeleteRemoteFile "
    ''' <summary>
    ''' Deletion of a remote file
    ''' </summary>
    Public Function DeleteRemoteFile(ByVal FileData As LicensingFileData) As Boolean
        Dim Id, WebFileName As String
        ' The remote name depends on whether the data carries a licence.
        If FileData.HasLicense Then Id = "License" Else Id = "Registration"
        WebFileName = WebFileNameOf(Id, FileData)
        Return WebClient().DeleteFile(WebFileName)
    End Function
#End Region

#Region " Main Dirs "
    Public Property BaseDir() As Dir
        Get
            Return LicenseMaster.BaseDir
        End Get
        Set(ByVal value As Dir)
            LicenseMaster.BaseDir = value
        End Set
    End Property

    Private mRegistrationDir As Dir
    ''' <summary>
    ''' The "Registration" subdirectory of the base directory, created on demand.
    ''' </summary>
    Public ReadOnly Property RegistrationDir() As Dir
        Get
            If mRegistrationDir Is Nothing Then
                Dim RegDir As Dir = LicenseMaster.BaseDir
                If Not RegDir Is Nothing Then
                    RegDir = RegDir.Dir("Registration")
                    If RegDir.Create() Then Return RegDir
                End If
                mRegistrationDir = RegDir
            End If
            Return mRegistrationDir
        End Get
    End Property

    Private mLicenseDir As Dir
    Public ReadOnly Property LicenseDir() As Dir
        Get
            If mLicenseDir Is Nothing Then
                Dim LicDir As Dir = LicenseMaster.BaseDir
                If Not LicDir Is Nothing Then
                    LicDir = LicDir.Dir("License")
                    If LicDir.Create() Then Return LicDir
                End If
                mLicenseDir = LicDir
            End If
            Return mLicenseDir
        End Get
    End Property
#End Region

#Region " Texts "
    Private Shared mTexts As TextConsumer
    Public Shared Property Texts() As TextConsumer
        Get
            If mTexts Is Nothing Then mTexts = New TextConsumer("NorlaRix.License")
            Return mTexts
        End Get
        Set(ByVal value As TextConsumer)
            mTexts = value
            ' Any assigned text source is forced to this library's assembly name.
            mTexts.AssemblyName = "NorlaRix.License"
        End Set
    End Property
#End Region

#Region " LicenseState / Demo "
    Dim mDemo As DemoPhase
    Public Function IsActive(ByVal ComponentId As String) As Boolean
        ' The state is recomputed on every call, which rereads the files and may contact the
        ' licence server.
        LicApplication.mLicensingState = StartUp()
        Select Case LicApplication.LicensingState
            Case LicensingStates.Empty
                Return False

            ' During the trial period and after registration, every component counts as active.
            Case LicensingStates.AfterInstall, LicensingStates.Registered
                Return True

            Case LicensingStates.Licensed
                If FileData.Id Is Nothing Then FileData = LicensingData
                ' Asking for the application's own id checks the whole licence. Any other id
                ' checks that component's licence, and an unknown id gives False.
                If ComponentId = User.AppId Then
                    Return FileData.License.IsActive
                Else
                    Return FileData.License.IsActive(ComponentId)
                End If

            Case LicensingStates.Ended
                Return False
        End Select
    End Function

    Public Function StartUp() As LicensingStates
        If Not User.Seller.IsSeller Then
            LicApplication.mLicensingState = LicensingState()
            ' A non-licensed client asks the licence server, when enabled and reachable, for a
            ' shared licence.
            If LicApplication.mLicensingState <> LicensingStates.Licensed AndAlso LicApplication.EnableLicenseServer _
                    AndAlso Not User.IsLicenseServer AndAlso Not LiceseServer() Is Nothing Then
                If GetLicenseFromServer() Then
                    If FileData.IsServed Then
                        ' A served licence is trusted as matching without a local hardware check.
                        FileData.License.mIsMatching = True
                        LicApplication.mLicensingState = LicensingStates.Licensed
                    End If
                End If
            End If
        End If
        ' Sellers get the stored state back unchanged.
        Return LicApplication.LicensingState
    End Function

    Private Function MatchLicense(ByRef FileData As LicensingFileData) As Boolean
        If User.Seller.IsSeller Then Exit Function
        If FileData.HasLicense Then
            Dim Machine As MachineData = FileData.Registration.Machine
            Dim HWInfo As New HWInfo
            Dim Score As Int16
            Select Case FileData.License.LicenseType
                Case LicenseTypes.WindowsLicense
                    ' A Windows licence needs both the install date and the serial number hashes
                    ' to match.
                    If Machine.WindowsInstallDate = HashInfo(HWInfo.WindowsInstallDate) Then
                        If Machine.WindowsSerialNumber = HashInfo(HWInfo.WindowsSerialNumber) Then
                            FileData.License.mIsMatching = True
                        End If
                    End If

                Case LicenseTypes.NetzworkLicenses, LicenseTypes.ServerLicenses
                    If Machine.Domain = HashInfo(HWInfo.Domain) Then
                        FileData.License.mIsMatching = True
                    End If

                Case LicenseTypes.WorkstationLicense
                    If Machine.BootDiskId = HashInfo(HWInfo.BootDiskId) Then Score += 1
                    If Machine.Domain = HashInfo(HWInfo.Domain) Then Score += 1
                    ' Workstation licences need more than 4 of these 8 checks. If disk, MAC,
                    ' mainboard, processor and install date match, the score is 5 and the licence
                    ' matches. With 4 matches it does not.
                    If Machine.WorkstationId = HashInfo(HWInfo.Domain) Then Score += 1
                    If Machine.MachineName = HashInfo(Environment.MachineName) Then Score += 1
                    If Machine.MACAddress = HashInfo(HWInfo.MACAddress) Then Score += 1
                    If Machine.MainBoard = HashInfo(HWInfo.MainBoard) Then Score += 1
                    If Machine.ProcessorId = HashInfo(HWInfo.ProcessorId) Then Score += 1
                    If Machine.WindowsInstallDate = HashInfo(HWInfo.WindowsInstallDate) Then Score += 1
                    If Score > 4 Then FileData.License.mIsMatching = True
            End Select
        End If
        If FileData.License.mIsMatching And LicApplication.EnableLicenseServer Then
            ' A matching local licence is offered to the licence server unless it came from the
            ' server or this is the server itself.
            If FileData.HasLicense And Not (FileData.IsServed Or User.IsLicenseServer) And Not LiceseServer() Is Nothing Then
                Dim Version As LicenseServer.ServerLicenseVersion = LiceseServer().LicenseVersion(ServerPass())
                If Version.Done Then
                    ' The upload happens only if the server has no licence or holds this same one
                    ' with an older date. The stamp compared is ChangeDate, or Date when the file
                    ' was never changed.
                    If Version.NoLicense Or (Version.Id = FileData.Id) Then
                        Dim Date4Update As Date
                        If FileData.ChangeDate.Equals(Date.MinValue) Then
                            Date4Update = FileData.Date
                        Else
                            Date4Update = FileData.ChangeDate
                        End If
                        If Version.Date < Date4Update Then
                            Dim LicenseTransport As New LicenseServer.LicenseTransport With {.Result = LicenseServer.LicenseTransportResult.Done, _
                                                        .Domain = LicApplication.Domain, _
                                                        .AppId = LicApplication.Id}
                            LicenseTransport.License = FileData.File.Binary
                            LiceseServer().SharedLicense(ServerPass()) = LicenseTransport
                        End If
                    End If
                End If
            End If
            Return True
        ElseIf Not User.IsLicenseServer And LicApplication.EnableLicenseServer Then
            ' A licence that does not match this machine is replaced from the server when
            ' possible. Otherwise it is locked.
            If Not GetLicenseFromServer() Then
                FileData.mLocked = True
            End If
        Else
            ' Without a licence server, an unmatched file is locked exactly when it carries a
            ' licence.
            FileData.mLocked = FileData.HasLicense
        End If
    End Function

    Private Function ServerPass() As ServerPassData
        Dim HWInfo As New HWInfo
        ' The user name is the hashed machine name. The pass is marked authenticated on the client
        ' side.
        Return New ServerPassData With {.UserName = HashInfo(Environment.MachineName), _
                                        .Password = HWInfo.WindowsInstallDate, _
                                        .mAuthenticated = True}
    End Function

    Private ServerDone As Boolean
    Private Function GetLicenseFromServer() As Boolean
        Dim Result As Boolean
        ' The server is asked at most once per instance. ServerDone is set even after errors, so
        ' later calls return False without retrying.
        If Not ServerDone And Not IsNothing(LiceseServer()) Then
            Dim PassData As ServerPassData = ServerPass()
            Dim LicenseTransport As LicenseServer.LicenseTransport
            Try
                If LiceseServer()(PassData) Then
                    LicenseTransport = LiceseServer().SharedLicense(PassData)
                    Select Case LicenseTransport.Result
                        Case LicenseServer.LicenseTransportResult.Done
                            Dim LicBox As New DataBox("Licensing")
                            LicBox.FromXml(Encoding.BytesToText(LicenseTransport.License), Crypter())
                            ' The served licence is parsed like a local file, then marked as
                            ' served and locked.
                            FileData = LicensingData(LicBox)
                            FileData.mIsServed = True
                            FileData.mLocked = True
                            Result = True

                        Case LicenseServer.LicenseTransportResult.Error
                            [Do].Msg(MsgTexts.Get("M4", "License Server Error") & ": " & LicenseServer.LastEx.ToString)

                        Case LicenseServer.LicenseTransportResult.UsersExceed
                            [Do].Msg(MsgTexts.Get("M5", "The maximum of licensed users is exceeded"))
                    End Select
                End If
            Catch ex As Exception
                [Do].Msg(MsgTexts.Get("M4", "License Server Error") & ": " & ex.Message)
            End Try
            ServerDone = True
        End If
        Return Result
    End Function

    Public Function LicensingState() As LicensingStates
        ' Goes through the LicensingData getter, so it may load, match and cache the local data.
        Return LicensingState(LicensingData)
    End Function

    Friend Function LicensingState(ByVal FileData As LicensingFileData) As LicensingStates
        ' Sellers get the default, Empty. Non-sellers never get Empty from this function.
        If User.Seller.IsSeller Then Exit Function
        'The License File is marked
        If GetLicensingFile("License").Exists Then
            If FileData.HasLicense Then
                If FileData.License.IsLicensed Then
                    Return LicensingStates.Licensed
                End If
                ' A licence that is no longer valid, for example past its end date, falls back to
                ' Registered when registration data exists.
                If FileData.HasRegistration Then Return LicensingStates.Registered
            End If
        End If
        If GetLicensingFile("Registration").Exists Then
            If FileData.HasRegistration Then Return LicensingStates.Registered
        End If
        ' With a limit of 30, DaysLeftWithoutLicense returns at most 31. 31 gives Ended, while 30
        ' or less gives AfterInstall.
        If Demo.DaysLeftWithoutLicense() > LicApplication.DaysWithoutLicense Then
            Return LicensingStates.Ended
        Else
            Return LicensingStates.AfterInstall
        End If
    End Function
#End Region

#Region " Demo "
    Public ReadOnly Property Demo() As DemoPhase
        Get
            If mDemo Is Nothing Then
                ' Created on first use with the domain and id current at that time. Later changes
                ' to either do not reach it.
                mDemo = New DemoPhase(LicApplication.Domain, LicApplication.Id, Me)
            End If
            Return mDemo
        End Get
    End Property
#End Region

#Region " MsgTexts "
    Dim mmTexts As Languages
    Private ReadOnly Property MsgTexts() As Languages
        Get
            ' Message texts come from the "Server" section of the shared text source, loaded once.
            If mmTexts Is Nothing Then mmTexts = Texts.Language("Server")
            Return mmTexts
        End Get
    End Property
#End Region

End Class
