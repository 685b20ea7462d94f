Imports cc.NorlaRix.Security
Imports cc.NorlaRix.Time

Partial Public NotInheritable Class Server
    ''' <summary>
    ''' Tracks the trial period. It stores the first-seen install date and a last-access date as
    ''' encoded registry values, and it reads the Server's cached registration date and application
    ''' limits to count how many trial days have been used.
    ''' </summary>
    Public Class DemoPhase
        Private Server As Server
        Private AppId As String

        Public Sub New(ByVal Domain As String, ByVal AppId As String, ByVal Server As Server)
            Me.Server = Server
            ' Every registry value name includes this combined text. For domain "d" and id "App"
            ' it is "d.App", which keeps separate applications apart.
            Me.AppId = Domain & "." & AppId
        End Sub

        Private Function RegKey(ByVal Id As String) As String
            ' The value name is the id plus the combined app id, turned into bytes and rendered
            ' with the Old text encoding.
            Dim bKey() As Byte = Crypt.TextToBytes(Id & AppId)
            Return Crypt.BytesToTextOld(bKey)
        End Function

        Private Function GetRegistryKey(ByVal Id As String, ByVal [Default] As String, ByVal FromUser As Boolean) As String
            Dim RawId As String = Id
            ' The raw id is kept because SetRegistryKey applies RegKey itself. Passing the
            ' already-encoded name would encode it twice.
            Id = RegKey(Id)
            Dim TextValue As String = String.Empty
            ' Reads the machine-wide location unless FromUser is set, then falls back to the
            ' per-user location.
            If Not FromUser Then TextValue = Registry.Get(Registry.MainKeys.LocalMachine, "Microsoft.Update.MSLInfo\CLSID", Id, "")
            If TextValue = "" Then TextValue = Registry.Get(Registry.MainKeys.CurrentUser, "Software\Microsoft\MSLInfo\Referenze", Id, "")
            If TextValue = "" And [Default] > "" Then
                ' When nothing is stored, the default is written. SetRegistryKey returns the
                ' encoded form, so the decoding below treats it like a value read from the
                ' registry.
                TextValue = SetRegistryKey(RawId, [Default])
            End If
            ' Decoding reverses SetRegistryKey's encoding in the opposite order: Old bytes first,
            ' then plain text.
            Dim ttt() As Byte = Crypt.TextToBytesOld(TextValue)
            TextValue = Crypt.BytesToText(ttt)
            Return TextValue
        End Function

        Friend Function SetRegistryKey(ByVal Id As String, ByVal value As String) As String
            Id = RegKey(Id)
            Dim TextValue() As Byte = Crypt.TextToBytes(value)
            value = Crypt.BytesToTextOld(TextValue)
            ' Tries the machine-wide location first and writes the per-user location only when
            ' that write reports failure.
            If Not Registry.Set(Registry.MainKeys.LocalMachine, "Microsoft.Update.MSLInfo\CLSID", Id, value) Then
                Registry.Set(Registry.MainKeys.CurrentUser, "Software\Microsoft\MSLInfo\Referenze", Id, value)
            End If
            Return value
        End Function

        Private mInstallDate As Date
        Public ReadOnly Property InstallDate() As Date
            Get
                ' Computed once per instance. Date.MinValue marks "not yet read".
                If mInstallDate.Equals(Date.MinValue) Then
                    Dim DateValue As String = Text.Time.ToField(Now)
                    ' The first read seeds the machine-wide entry with the current time. Later
                    ' runs get the stored date back, so the install date never advances.
                    DateValue = GetRegistryKey("", DateValue, False)
                    Dim FirstDate As Date = Text.Time.FromField(DateValue)
                    ' The per-user entry is read without seeding. When it is empty, SecondDate
                    ' stays Date.MinValue and the machine value decides.
                    DateValue = GetRegistryKey("", "", True)
                    Dim SecondDate As Date
                    If DateValue > "" Then SecondDate = Text.Time.FromField(DateValue)
                    Dim AccessDate As Date = LastAccessDate
                    mInstallDate = Dates.Higher(FirstDate, SecondDate)
                End If
                Return mInstallDate
            End Get
        End Property

        Private mLastAccessDate As Date
        Public ReadOnly Property LastAccessDate() As Date
            Get
                If mLastAccessDate.Equals(Date.MinValue) Then
                    Dim DateValue As String = Text.Time.ToField(Now)
                    ' The "AccessId" entry is seeded with the current time on first read and
                    ' cached for this instance.
                    DateValue = GetRegistryKey("AccessId", DateValue, False)
                    mLastAccessDate = Text.Time.FromField(DateValue)
                End If
                Return mLastAccessDate

            End Get
        End Property

        Public Function DaysLeftWithoutLicense() As Int16
            Dim ToDate As Date = LastAccessDate
            ' The end point is the later of the stored last access and now, so a stored access
            ' date in the future still counts.
            If ToDate < Now Then ToDate = Now
            Dim FromDate As Date = InstallDate
            Dim LicDate As Date = Server.FileData.Registration.Date
            ' The start point is the earlier of install date and registration date.
            If LicDate < FromDate Then FromDate = LicDate
            Dim Days As Int32 = Dates.Days(ToDate, FromDate)
            ' Clamping keeps the result at most DaysWithoutLicense + 1. That is exactly the
            ' smallest value for which Server.LicensingState's "greater than DaysWithoutLicense"
            ' test reports Ended.
            If Days > Server.LicApplication.DaysWithoutLicense Then Days = Server.LicApplication.DaysWithoutLicense
            ' Adding 1 counts the first day. If Dates.Days yields 12 and the limit is 30, the
            ' result is 13, which is still inside the trial.
            Return CType(Days + 1, Int16)
        End Function

    End Class

End Class
