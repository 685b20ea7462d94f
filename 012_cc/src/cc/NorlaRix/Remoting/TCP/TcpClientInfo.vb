Imports cc.NorlaRix.Data
Namespace cc.NorlaRix.Remoting.TCP

    ''' <summary>
    ''' Settings holder passed around as ITcpClientInfo. It stores the address, port, the type and
    ''' id pairs for the well-known object and for broadcast events, and the remoting and logging
    ''' flags. Identity and LogFile are created on first read when they have no value.
    ''' </summary>
    Public Class TcpClientInfo
        Implements ITcpClientInfo

        Private mTcpURL As String
        Private mTcpPort As Integer
        Private mTcpTimeOut As Integer

        ''' <summary>
        ''' Each Type is paired with a string id held in a separate field. The pairs are set
        ''' independently, and nothing here checks that they match.
        ''' </summary>
        Private mWellKnownType As Type
        Private mWellKnownTypeId As String
        Private mBroadcastEventsType As Type
        Private mBroadcastEventsTypeId As String

        Private mNeedRemoting As Boolean

        Public Property BroadcastEventsType() As Type Implements ITcpClientInfo.BroadcastEventsType
            Get
                Return mBroadcastEventsType
            End Get
            Set(ByVal Value As Type)
                mBroadcastEventsType = Value

            End Set
        End Property

        Public Property BroadcastEventsTypeId() As String Implements ITcpClientInfo.BroadcastEventsTypeId
            Get
                Return mBroadcastEventsTypeId
            End Get
            Set(ByVal Value As String)
                mBroadcastEventsTypeId = Value
            End Set
        End Property

        Public Property NeedRemoting() As Boolean Implements ITcpClientInfo.NeedRemoting
            Get
                Return mNeedRemoting
            End Get
            Set(ByVal Value As Boolean)
                mNeedRemoting = Value
            End Set
        End Property
        Public Property TcpPort() As Integer Implements ITcpClientInfo.TcpPort
            Get
                Return mTcpPort
            End Get
            Set(ByVal Value As Integer)
                mTcpPort = Value
            End Set
        End Property

        Public Property TcpURL() As String Implements ITcpClientInfo.TcpURL
            Get
                Return mTcpURL
            End Get
            Set(ByVal Value As String)
                mTcpURL = Value
            End Set

        End Property


        Public Property WellKnownType() As Type Implements ITcpClientInfo.WellKnownType
            Get
                Return mWellKnownType
            End Get
            Set(ByVal Value As Type)
                mWellKnownType = Value

            End Set
        End Property


        Public Property WellKnownTypeId() As String Implements ITcpClientInfo.WellKnownTypeId
            Get
                Return mWellKnownTypeId
            End Get
            Set(ByVal Value As String)
                mWellKnownTypeId = Value
            End Set
        End Property

        Private mIdentity As Identity

        ''' <summary>
        ''' The first read creates an identity named "DefaultIdentiy" if none was set. Assigning
        ''' Nothing makes the next read create a fresh default again.
        ''' </summary>
        Public Property Identity() As Identity Implements ITcpClientInfo.Identity
            Get
                If mIdentity Is Nothing Then
                    mIdentity = New Identity("DefaultIdentiy")

                End If
                Return mIdentity
            End Get
            Set(ByVal value As Identity)
                mIdentity = value
            End Set
        End Property

        Private mIsLogging As Boolean
        ''' <summary>
        ''' Only a flag. Setting it does not create or open the log file.
        ''' </summary>
        Public Property IsLogging() As Boolean Implements ITcpClientInfo.IsLogging
            Get
                Return mIsLogging
            End Get
            Set(ByVal value As Boolean)
                mIsLogging = value
            End Set
        End Property

        Private mLogFile As LogFile

        ''' <summary>
        ''' Built on first read as TCPClient.Log inside a Log folder under Application.BinDir. The
        ''' folder is created at that moment. Each TcpClientInfo instance makes its own LogFile
        ''' object, even though all of them point to the same path.
        ''' </summary>
        Public ReadOnly Property LogFile() As LogFile Implements ITcpClientInfo.LogFile
            Get
                If mLogFile Is Nothing Then
                    Dim f As New File(Application.BinDir.Dir("Log").File("TCPClient.Log"))
                    f.Dir.Create()
                    mLogFile = New LogFile(f)
                End If
                Return mLogFile
            End Get
        End Property

    End Class
End Namespace
