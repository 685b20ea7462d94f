Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.CompilerServices

Namespace cc.NorlaRix.Remoting.TCP

    ''' <summary>
    ''' Wraps one .NET Remoting TcpChannel that uses binary formatters with full type filtering.
    ''' Callers build it for a server port or for a client address, then call RegisterChannel.
    ''' Failures from Url and RegisterChannel are kept in LastException instead of being thrown.
    ''' </summary>
    Public Class Channel

        Private mChannel As TcpChannel


        Private mUrl As String

        Private mLastException As Exception

        ''' <summary>
        ''' Server form: ForClient is False, so no client formatter provider is passed to the
        ''' TcpChannel.
        ''' </summary>
        Public Sub New(ByVal Port As Integer)

            DoChannel(Port, False)

        End Sub

        ''' <summary>
        ''' Client form: keeps the raw address for Url and also builds a binary client formatter
        ''' provider.
        ''' </summary>
        Public Sub New(ByVal Url As String, ByVal Port As Integer)

            mUrl = Url
            DoChannel(Port, True)

        End Sub

        ''' <summary>
        ''' cp stays Nothing unless ForClient is True. The channel name is a new GUID, so every
        ''' instance gets a unique name. ChannelServices refuses a second channel with a name that
        ''' is already registered, so several instances can coexist in one process.
        ''' </summary>
        Private Sub DoChannel(ByVal Port As Integer, ByVal ForClient As Boolean)

            Dim cp As BinaryClientFormatterSinkProvider

            If ForClient Then cp = New BinaryClientFormatterSinkProvider

            Dim sp As New BinaryServerFormatterSinkProvider
            ' Full filter level lets the server side deserialize any type, including object
            ' references passed back to it.
            sp.TypeFilterLevel = TypeFilterLevel.Full

            Dim propertys As IDictionary = New Hashtable
            propertys.Item("name") = Guid.NewGuid.ToString
            propertys.Item("port") = Port.ToString
            propertys.Item("typeFilterLevel") = TypeFilterLevel.Full.ToString

            mChannel = New TcpChannel(propertys, cp, sp)

        End Sub

        ''' <summary>
        ''' Normalizes the stored address on each read and writes the result back. Backslashes
        ''' become slashes, and one leading "//" is stripped. For example, "\\srv\app" becomes
        ''' "//srv/app" and then "srv/app". A bare "//" is kept because its length is 2. Nothing or
        ''' an empty value fails the &gt; "" test and is returned as is.
        ''' </summary>
        Public ReadOnly Property Url As String
            Get
                Try
                    If mUrl > "" Then
                        mUrl = mUrl.Replace("\", "/")
                        If mUrl.StartsWith("//") Then
                            If mUrl.Length > 2 Then
                                mUrl = mUrl.Substring(2)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    mLastException = ex
                End Try
                Return mUrl
            End Get
        End Property

        <CLSCompliant(False)>
        Public ReadOnly Property h As TcpChannel
            Get
                Return mChannel

            End Get
        End Property

        ''' <summary>
        ''' Returns True if either attempt succeeds, otherwise the default False. The retry runs
        ''' only after UnRegisterChannels has removed every channel registered in the process,
        ''' including channels owned by other instances.
        ''' </summary>
        Public Function RegisterChannel() As Boolean
            Try
                ChannelServices.RegisterChannel(h, False)
                Return True

            Catch ex As Exception
                mLastException = ex
                UnRegisterChannels()
                Try
                    ChannelServices.RegisterChannel(h, False)
                    Return True

                Catch ex2 As Exception
                    mLastException = ex2
                End Try
            End Try

        End Function

        ''' <summary>
        ''' Repeatedly removes whichever channel is currently first until none remain. The counter
        ''' caps this at 99 passes, so a channel that refuses to unregister cannot keep the loop
        ''' running forever. All errors are swallowed.
        ''' </summary>
        Public Sub UnRegisterChannels()

            Try
                Dim i As Integer
                Do While ChannelServices.RegisteredChannels.Length > 0 And i < 99
                    Try
                        i += 1
                        ChannelServices.UnregisterChannel(ChannelServices.RegisteredChannels(0))
                    Catch ex2 As Exception
                    End Try
                Loop
            Catch ex As Exception
            End Try
            ' A full collection and finalizer wait run after every unregister pass, even when
            ' nothing was removed.
            GC.Collect()
            GC.WaitForPendingFinalizers()

        End Sub

        ''' <summary>
        ''' Holds the most recent failure. A later success does not clear it.
        ''' </summary>
        Public ReadOnly Property LastException() As Exception
            Get
                Return mLastException
            End Get
        End Property

    End Class
End Namespace
