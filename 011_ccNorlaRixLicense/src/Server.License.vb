Imports cc.NorlaRix.Data

Partial Public NotInheritable Class Server

    ''' <summary>
    ''' Stored by name through ToString and read back with EnumFromValue. Renaming a member makes
    ''' existing licence files unreadable for that field.
    ''' </summary>
    Public Enum LicenseTypes
        WindowsLicense
        NetzworkLicenses
        WorkstationLicense
        ServerLicenses
    End Enum

    ''' <summary>
    ''' Also stored by name. Only Automatic and ConfirmYearly affect the overdue calculation.
    ''' </summary>
    Public Enum RenewalTypes
        LifeTime
        WindowsLife
        Automatic
        ConfirmYearly
        EndDate
    End Enum

    ''' <summary>
    ''' One licence, either for the whole application or for a single component. IsLicensed and
    ''' IsOverdue are computed once against the clock and cached through Done. Because this is a
    ''' structure, the cache lives in each copy separately.
    ''' </summary>
    Public Structure LicenseData
        Public Id As String
        Public [Date], ChangeDate As Date
        Public LicenseType As LicenseTypes
        Public NumberOfLicenses As Int32
        Public BeginDate, EndDate As Date
        Public RenewalType As RenewalTypes
        Public NextNoticeDate As Date
        Public MonthsOfLocking As Int16
        Public Disabled As Boolean
        Public IsDemo As Boolean
        Private Done As Boolean
        Private mIsLicensed As Boolean
        Private mIsOverdue As Boolean
        Friend mIsMatching As Boolean
        Public mComponents As LicenseComponents

        'Internal used
        Public ReadOnly Property IsLicensed() As Boolean
            Get
                ' The first access computes both flags. Later accesses on the same copy keep that
                ' result even after the licence expires.
                If Not Done Then SetLicense()
                Return mIsLicensed
            End Get
        End Property

        Public ReadOnly Property IsOverdue() As Boolean
            Get
                If Not Done Then SetLicense()
                Return mIsOverdue
            End Get
        End Property

        Friend Sub SetLicense()
            Dim CurrentDate As Date = Now
            ' Each condition is checked only when the previous one held: a positive count, not
            ' disabled, begun, and not ended. An unset EndDate (Date.MinValue) means no end.
            mIsLicensed = NumberOfLicenses > 0
            If mIsLicensed Then
                mIsLicensed = Not Disabled
                If mIsLicensed Then
                    ' Only the date part of BeginDate is used. A begin time of 15:00 today already
                    ' counts as begun at 09:00 today.
                    mIsLicensed = BeginDate.Date <= CurrentDate
                    If mIsLicensed Then
                        mIsLicensed = EndDate.Equals(Date.MinValue) OrElse Not EndDate < CurrentDate
                    End If
                End If
            End If
            ' Overdue depends on mIsLicensed, so it must be computed after the licence checks
            ' above.
            SetOverdue()
            Done = True
        End Sub

        Friend Sub SetOverdue()
            Dim CurrentDate As Date = Now
            If mIsLicensed Then
                Select Case RenewalType
                    Case RenewalTypes.Automatic
                        mIsOverdue = False
                    Case RenewalTypes.ConfirmYearly
                        If Not NextNoticeDate.Equals(Date.MinValue) Then
                            ' Overdue once the lock grace period after the notice date has passed.
                            ' A notice date of 31 January plus 1 month becomes 28 or 29 February,
                            ' because AddMonths clamps to month end, and the licence is overdue
                            ' from that day on.
                            mIsOverdue = NextNoticeDate.AddMonths(MonthsOfLocking) <= CurrentDate
                        End If
                End Select
            Else
                ' Renewal types other than Automatic and ConfirmYearly leave the flag as it was,
                ' which is False on a freshly read structure.
                mIsOverdue = False
            End If
        End Sub

        ''' <summary>
        ''' Set by Server's MatchLicense and StartUp when the stored hardware fingerprint fits this
        ''' machine, or when the licence came from the licence server.
        ''' </summary>
        Public ReadOnly Property IsMatching() As Boolean
            Get
                Return mIsMatching
            End Get
        End Property

        'End Internal

        Public ReadOnly Property IsActive(ByVal Id As String) As Boolean
            Get
                ' An empty id means the whole licence. Otherwise the component's licence decides,
                ' and an unknown component yields a default licence with zero licences, so it is
                ' never active.
                If Id = "" Then Return IsActive
                Return ComponentLicense(Id).IsActive

            End Get
        End Property

        Public ReadOnly Property IsActive() As Boolean
            Get
                ' Non-short-circuit And evaluates both properties. Thanks to the Done cache, the
                ' licence checks still run at most once.
                Return IsLicensed And Not IsOverdue
            End Get
        End Property

        Public ReadOnly Property ComponentLicense(ByVal Id As String) As LicenseData
            Get
                ' A missing component comes back as a default structure with a Nothing Id, which
                ' equals "" here. The property then returns a default LicenseData.
                If Components(Id).Id <> "" Then Return Component(Id).License
            End Get
        End Property

        Public ReadOnly Property Component(ByVal Id As String) As LicComponentData
            Get
                Return Components(Id)
            End Get
        End Property

        Public ReadOnly Property Components() As LicenseComponents
            Get
                If mComponents Is Nothing Then mComponents = New LicenseComponents
                Return mComponents
            End Get
        End Property
    End Structure

    Public Class LicenseComponents
        Inherits List(Of LicComponentData)
        ''' <summary>
        ''' Linear search of direct entries only. A miss returns a default structure.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal Id As String) As LicComponentData
            Get
                For Each Component As LicComponentData In Me
                    If Component.Id = Id Then Return Component
                Next
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Everything stored in one licensing file: header ids and dates, application, user, seller,
    ''' customer, registration and licence sections, and the File it was read from.
    ''' </summary>
    Public Structure LicensingFileData
        Public Id As String
        Public Domain As String
        Public AppId As String
        Public Application As ApplicationData
        Public [Date], ChangeDate As Date
        Public User As UserData
        Public Seller As SellerData
        Public Customer As CustomerData
        Public Registration As RegistrationData
        Public License As LicenseData
        Friend mIsServed As Boolean
        Friend mLocked As Boolean
        Public File As File
        Public ReadOnly Property HasRegistration() As Boolean
            Get
                ' Registered means the registration section carries a date.
                Return Not Registration.Date.Equals(Date.MinValue)
            End Get
        End Property
        Public ReadOnly Property HasLicense() As Boolean
            Get
                ' Only the licence count matters here. Dates and Disabled are checked by
                ' LicenseData.IsLicensed instead.
                Return License.NumberOfLicenses > 0
            End Get
        End Property
        Public ReadOnly Property IsServed() As Boolean
            Get
                Return mIsServed
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean
            Get
                Return mLocked
            End Get
        End Property
    End Structure

    Public Structure CustomerData
        Public Id As String
        Public Name As String
        Public Name2 As String
        Public Address As String
        Public Zip As String
        Public City As String
        Public Country As String
        Public Email As String
        Public Telefon As String
        Public Note As String
        Public Language As String
        Public UserType As String
        Public VATId As String
        Public TaxNumber As String
        Public UserName As String
    End Structure
    Public Structure LicComponentData
        Public Id As String
        Public Name As String
        Public License As LicenseData
        Private mIsLicensed As Boolean
    End Structure
    ''' <summary>
    ''' Computed by Server.LicensingState in order of precedence: Licensed, then Registered, then
    ''' Ended or AfterInstall.
    ''' </summary>
    Public Enum LicensingStates
        Empty
        AfterInstall
        Registered
        Licensed
        Ended
    End Enum

End Class
