Imports cc.NorlaRix.Text
Imports cc.Country.Language

Partial Public NotInheritable Class Server
    ''' <summary>
    ''' Describes one licensed application. Because it is a Structure, every assignment copies it.
    ''' The lazily created Components list is a reference, so copies made after the list exists
    ''' share it. Reading Components on a temporary copy creates a list that the original never
    ''' sees.
    ''' </summary>
    Public Structure ApplicationData
        Public Domain As String
        Public Id As String
        Public Name As String
        Public CopyRight As String
        Public LicensingUrl As String
        Public Icon As Icon
        Public Version As String
        Public Build As String
        Public HasSellers As Boolean
        Public IsSingleUserLicense As Boolean
        Public DefaultSeller As SellerData
        Public DefaultRenewalType As RenewalTypes
        Public DefaultLicenseType As LicenseTypes
        ''' <summary>
        ''' Written by Server's constructors through Friend access. Callers can only read it,
        ''' through EnableLicenseServer.
        ''' </summary>
        Friend mEnableLicenseServer As Boolean
        Private mNeedToRegister As Boolean
        Private mDaysWithoutLicense As Int16
        Public UniqueId As Guid
        Public DaysWithoutLicenseAlert As Int16
        Public DaysAfterRegistrationDelay As Int16
        Public LicenseDefaultYears As Int16
        ''' <summary>
        ''' Server updates this state as a side effect of reading licensing data and of StartUp, so
        ''' callers see it through the read-only LicensingState.
        ''' </summary>
        Friend mLicensingState As LicensingStates
        Public mComponents As ApplicationComponents

        Public Sub Add(ByVal Id As String, ByVal Languages As ComponentLanguages, ByVal IsDefault As String)
            Dim Component As New AppComponentData
            ' Assigning the structure to an Object field boxes a copy of it. Parent is a snapshot
            ' taken at the time of the call, and later changes to this application are not
            ' reflected in it.
            Component.Parent = Me
            Component.Id = Id
            Component.mLanguages = Languages
            ' CBool accepts "True", "False" or numeric text and throws InvalidCastException for
            ' any other string.
            Component.IsDefault = CBool(IsDefault)
            Components.Add(Component)
        End Sub

        Public Sub SetIcon(ByVal Icon As Icon)
            Me.Icon = Icon
        End Sub

        Public ReadOnly Property EnableLicenseServer() As Boolean
            Get
                Return mEnableLicenseServer
            End Get
        End Property

        Public Property NeedToRegister() As Boolean
            Get
                Return mNeedToRegister
            End Get
            Set(ByVal value As Boolean)
                ' Sticky flag: once it is True, it can never return to False. Setting False while
                ' it is already False changes nothing.
                If mNeedToRegister = False Then mNeedToRegister = value
            End Set
        End Property

        Public Property DaysWithoutLicense() As Int16
            Get
                Return mDaysWithoutLicense
            End Get
            Set(ByVal value As Short)
                ' The first non-zero value wins. Setting 30 and then 60 leaves 30. Setting 0 keeps
                ' the field open for a later value.
                If mDaysWithoutLicense = 0 Then mDaysWithoutLicense = value
            End Set
        End Property
        Public ReadOnly Property LicensingState() As LicensingStates
            Get
                Return mLicensingState
            End Get
        End Property
        Public ReadOnly Property Components() As ApplicationComponents
            Get
                If mComponents Is Nothing Then mComponents = New ApplicationComponents
                Return mComponents
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' A node in a component tree. Each node carries its own display texts and child components,
    ''' and both are created lazily like ApplicationData's list.
    ''' </summary>
    Public Structure AppComponentData
        Public Id As String
        Friend mLanguages As ComponentLanguages
        Public IsDefault As Boolean
        Public mComponents As ApplicationComponents
        Public Parent As Object
        Public Sub Add(ByVal Id As String, ByVal Languages As ComponentLanguages, ByVal IsDefault As String)
            Dim Component As New AppComponentData
            Component.Parent = Me
            Component.Id = Id
            Component.IsDefault = CBool(IsDefault)
            Component.mLanguages = Languages
            Components.Add(Component)
        End Sub


        ''' <summary>
        ''' Falls back through ComponentLanguages.Text, so an empty language set yields the literal
        ''' "missing".
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return Languages.Text
            End Get
        End Property

        Public ReadOnly Property Languages() As ComponentLanguages
            Get
                If mLanguages Is Nothing Then mLanguages = New ComponentLanguages
                Return mLanguages
            End Get
        End Property

        Public ReadOnly Property Components() As ApplicationComponents
            Get
                If mComponents Is Nothing Then mComponents = New ApplicationComponents
                Return mComponents
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' A component list with lookup by Id. The default property also searches one level of
    ''' children, while Item searches only the list itself.
    ''' </summary>
    Public Class ApplicationComponents
        Inherits List(Of AppComponentData)

        Default Public ReadOnly Property GetComponent(ByVal Id As String) As AppComponentData
            Get
                ' Checks each top-level Id first, then that component's direct children through
                ' the non-recursive Item. The search therefore reaches only two levels deep. A
                ' miss returns a default structure whose Id is Nothing, and that compares equal to
                ' "" in VB.
                For Each Component As AppComponentData In Me
                    If Component.Id = Id Then Return Component
                    If Component.Components.Count Then
                        Component = Component.Components.Item(Id)
                        ' Item returns a default structure when nothing matches. Its Nothing Id is
                        ' not greater than "", so an unsuccessful child search falls through to
                        ' the next top-level entry.
                        If Component.Id > "" Then Return Component
                    End If
                Next
            End Get
        End Property

        Public ReadOnly Property Item(ByVal Id As String) As AppComponentData
            Get
                For Each Component As AppComponentData In Me
                    If Component.Id = Id Then Return Component
                Next
            End Get
        End Property
    End Class

    Public Class ComponentLanguages
        Inherits Dictionary(Of LanguageIds, String)
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal Text As Object)
            ' Stores the single text under whichever language the application is currently running
            ' in.
            Add(Application.LanguageId, CType(Text, String))
        End Sub

        Public Sub New(ByVal Deu As String, ByVal Ita As String, ByVal Eng As String)
            Add(Deu, Ita, Eng)
        End Sub

        ''' <summary>
        ''' Dictionary.Add throws ArgumentException when a key already exists. A second call, or a
        ''' call after the three-argument constructor, fails on the first duplicate language.
        ''' </summary>
        Public Overloads Sub Add(ByVal Deu As String, ByVal Ita As String, ByVal Eng As String)
            MyBase.Add(LanguageIds.German, Deu)
            MyBase.Add(LanguageIds.Italian, Ita)
            MyBase.Add(LanguageIds.English, Eng)
        End Sub

        ''' <summary>
        ''' Prefers the current application language. Otherwise it returns the first value in
        ''' dictionary enumeration order, and "missing" when the set is empty.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Dim Value As String
                If ContainsKey(Application.LanguageId) Then
                    Return Item(Application.LanguageId)
                Else
                    For Each Value In Values
                        Return Value
                    Next
                End If
                Return "missing"
            End Get
        End Property
    End Class

End Class
