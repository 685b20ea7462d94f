Partial Public NotInheritable Class Server
    ''' <summary>
    ''' Serializable, so it is copied by value when passed to the remote licence server.
    ''' Server.ServerPass builds it from a hashed machine name.
    ''' </summary>
    <Serializable()> Public Structure ServerPassData
        Public UserName As String
        Public Password As String
        Friend mAuthenticated As Boolean
        Public ReadOnly Property IsAuthenticated() As Boolean
            Get
                Return mAuthenticated
            End Get
        End Property
    End Structure
    ''' <summary>
    ''' A file fetched from the web service: its decoded XML text, plus the data parsed from it.
    ''' </summary>
    Public Class LicenseWebFile
        Public FileContent As String
        Public FileData As LicensingFileData
    End Class

    ''' <summary>
    ''' Entries are identified by the licensing file Id, not by object reference.
    ''' </summary>
    Public Class LicenseWebFiles
        Inherits List(Of LicenseWebFile)
        ''' <summary>
        ''' Returns False when no entry has the Id, through the function's default return value.
        ''' </summary>
        Public Overloads Function Contains(ByVal FileData As LicensingFileData) As Boolean
            For Each LecenseWebFile As LicenseWebFile In Me
                If LecenseWebFile.FileData.Id = FileData.Id Then Return True
            Next
        End Function
        ''' <summary>
        ''' Returns Nothing when no entry has the Id.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal FileData As LicensingFileData) As LicenseWebFile
            Get
                For Each LecenseWebFile As LicenseWebFile In Me
                    If LecenseWebFile.FileData.Id = FileData.Id Then Return LecenseWebFile
                Next
            End Get
        End Property
        Public Overloads Function Remove(ByVal FileData As LicensingFileData) As Boolean
            For Each LecenseWebFile As LicenseWebFile In Me
                If LecenseWebFile.FileData.Id = FileData.Id Then
                    ' Returns right after removing. Continuing the For Each over a modified List
                    ' would throw InvalidOperationException.
                    Me.Remove(LecenseWebFile)
                    Return True
                End If
            Next
        End Function
    End Class

    ''' <summary>
    ''' Login state of the current user. The Friend fields are filled only by Server's
    ''' CustomerLogin, ServerLogin, Authenticate and InitUser.
    ''' </summary>
    Public Structure UserData
        Friend Domain As String
        Friend mAppId As String
        Friend mId As String
        Public UserId As String
        Public Password As String
        Public KeepPW As Boolean
        Public mSeller As SellerData
        Friend mAccount As String
        Friend mIsAdministrator As Boolean
        Friend mIsLicenseServer As Boolean
        Public ReadOnly Property AppId() As String
            Get
                Return mAppId
            End Get
        End Property
        Public ReadOnly Property Id() As String
            Get
                Return mId
            End Get
        End Property
        Public ReadOnly Property Seller() As SellerData
            Get
                Return mSeller
            End Get
        End Property
        Public ReadOnly Property Account() As String
            Get
                Return mAccount
            End Get
        End Property
        Public ReadOnly Property IsAdministrator() As Boolean
            Get
                Return mIsAdministrator
            End Get
        End Property
        Public ReadOnly Property IsLicenseServer() As Boolean
            Get
                Return mIsLicenseServer
            End Get
        End Property
    End Structure

    Public Structure SellerData
        Public Id As String
        Public Name As String
        Public Telefon As String
        Public Internet As String
        Public Email As String
        ''' <summary>
        ''' Set by Server.Authenticate. It is true for "Seller" and "Administrator" accounts and
        ''' cleared when the seller record has an empty Id.
        ''' </summary>
        Friend mIsSeller As Boolean
        Public ReadOnly Property IsSeller() As Boolean
            Get
                Return mIsSeller
            End Get
        End Property
    End Structure

End Class
