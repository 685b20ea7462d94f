Imports cc.NorlaRix



Namespace cc.NorlaRix.Remoting.TCP


    ''' <summary>
    ''' Shared helpers for the TCP client: they map client states to coarse connection states, give
    ''' localized state texts, cache one ServiceMaster per service name, and show the settings
    ''' dialog.
    ''' </summary>
    Public MustInherit Class TcpMaster
		''' <summary>
		''' Created on first use by ServiceMaster and keyed by service name, so it lives for the
		''' whole process.
		''' </summary>
		Private Shared ServiceMasters As Hashtable

        Public Shared ReadOnly Property ShortCutText() As String

			Get
				Return [To].Language("TCP Einstellungen", "Impostazione del TCP", "TCP Settings")

			End Get

		End Property

		''' <summary>
		''' Both initialization states and both connecting states (the direct one and the BC one)
		''' map to Connecting. Connected and BCConnected map to Connected. Every other state,
		''' including Error, BCError, ConnectionBreak, Stop, Quit, Empty and LogDebug, maps to
		''' Disconnected.
		''' </summary>
		Public Shared Function GetConnectionStateOf(ByVal Value As TcpClientStates) As ConnectionStates

			Select Case Value

				Case TcpClientStates.BCConnecting, TcpClientStates.Initialized,
						TcpClientStates.Initializing, TcpClientStates.Connecting

					Return ConnectionStates.Connecting

                Case TcpClientStates.Connected, TcpClientStates.BCConnected
                    Return ConnectionStates.Connected

                Case Else

                    Return ConnectionStates.Disconnected

            End Select

        End Function

        ''' <summary>
        ''' LogDebug and Empty give an empty string. A value not matched by any Case leaves s as
        ''' Nothing.
        ''' </summary>
        Public Shared ReadOnly Property StatesText(ByVal State As TcpClientStates) As String

            Get
                Dim s As String
                Select Case State

                    Case TcpClientStates.BCConnected
                        s = [To].Language("Meldungsserver verbunden", "Broadcast Server connesso", "Broadcast Server connected")

                    Case TcpClientStates.BCConnecting
                        s = [To].Language("Meldungsserver verbinden", "connessione Broadcast Server", "connecting to Broadcast Server")


                    Case TcpClientStates.BCError
                        s = [To].Language("Fehler Meldungsserver", "Errore Broadcast Server", "Broadcast Server error")

                    Case TcpClientStates.Connected
                        s = [To].Language("verbunden", "connesso", "connected")


                    Case TcpClientStates.Connecting
                        s = [To].Language("verbinden", "connettere", "connecting")

                    Case TcpClientStates.ConnectionBreak
                        s = [To].Language("Verbindung abgebrochen", "connessione interrotta", "connection breaked")

                    Case TcpClientStates.Disconnected
                        s = [To].Language("nicht verbunden", "disconnesso", "disconnected")

                    Case TcpClientStates.Error
                        s = My.Texts.Error

                    Case TcpClientStates.Initialized
                        s = [To].Language("initialisiert", "inizializzato", "initialized")

                    Case TcpClientStates.Initializing
                        s = [To].Language("initialisieren", "inizializzare", "initializing")

                    Case TcpClientStates.LogDebug
                        s = ""
                    Case TcpClientStates.Quit
                        s = [To].Language("Verbindung schließen", "connessione chiusa", "connection closed")

                    Case TcpClientStates.Stop
                        s = [To].Language("angehalten", "fermato", "stopped")

                    Case TcpClientStates.Empty
                        s = ""

                End Select
                Return s

            End Get
        End Property


        ''' <summary>
        ''' Returns the same instance on every call with the same name and creates it on the first
        ''' call. A missing key reads as Nothing, so the Item check also serves as the containment
        ''' test. ServiceName must not be Nothing, because Hashtable rejects null keys.
        ''' </summary>
        Public Shared ReadOnly Property ServiceMaster(ServiceName As String) As WinService.ServiceMaster

            Get

                If ServiceMasters Is Nothing Then
                    ServiceMasters = New Hashtable
                End If
                If ServiceMasters.Item(ServiceName) Is Nothing Then
                    ServiceMasters(ServiceName) = New WinService.ServiceMaster(ServiceName)
                End If

                Return CType(ServiceMasters.Item(ServiceName), WinService.ServiceMaster)

            End Get

        End Property

        ''' <summary>
        ''' Loads Settings into a modal form. Only on OK are the edits copied back into the same
        ''' Settings object and True returned. Any other result leaves Settings untouched and
        ''' returns the default False.
        ''' </summary>
        Public Shared Function Edit(Settings As TcpSettings) As Boolean

            Using f As New TcpForm
                f.Fill()
                f.SetData(Settings)
                Select Case f.ShowDialog

                    Case DialogResult.OK
                        f.GetData(Settings)
                        Edit = True

                    Case Else

                End Select
            End Using

        End Function

    End Class


    ''' <summary>
    ''' Serializable, but Server is excluded from serialization. A copy made that way has Server as
    ''' Nothing, while HasServer and IsConnected keep the values computed in the constructor.
    ''' </summary>
    <Serializable()>
    Public Class TcpClientEventArgs


        <NonSerialized()>
        Public ReadOnly Server As ITcpServer
        Public ReadOnly HasServer As Boolean
        Public ReadOnly IsConnected As Boolean


        ''' <summary>
        ''' Protected Friend so that derived classes can set the state after the base constructor
        ''' has run.
        ''' </summary>
        Protected Friend mState As TcpClientStates

        Public ReadOnly Property State() As TcpClientStates

            Get
                Return mState
            End Get
        End Property

        Public Sub New(ByVal Server As ITcpServer, ByVal IsConnected As Boolean)

            Me.Server = Server
            Me.HasServer = Server IsNot Nothing
            ' A connection is never reported without a server, whatever the caller passes.
            Me.IsConnected = IsConnected AndAlso Me.HasServer

        End Sub

    End Class

    <Serializable()> Public Class TcpClientBeforeEventArgs

        Inherits TcpClientEventArgs

        ''' <summary>
        ''' Public field that event handlers can set to request cancellation.
        ''' </summary>
        Public Cancel As Boolean
        Public Sub New(ByVal Server As ITcpServer, ByVal IsConnected As Boolean)
            MyBase.New(Server, IsConnected)
        End Sub
    End Class

    <Serializable()> Public Class TcpClientStateEventArgs
        Inherits TcpClientEventArgs

        Private mEx As Exception


        ''' <summary>
        ''' In the Error state this never returns Nothing: if no exception was given, a new empty
        ''' Exception is created on each read. Other states return the stored value, which may be
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Ex() As Exception

            Get

                If State = TcpClientStates.Error Then

                    If mEx Is Nothing Then
                        Return New Exception
                    End If

                End If

                Return mEx
            End Get
        End Property

        Public ReadOnly Property StateText() As String
            Get
                ' Text comes from TcpClient.TcpStateText, not from TcpMaster.StatesText.
                Return TcpClient.TcpStateText(State)

            End Get
        End Property

        Public Sub New(ByVal Server As ITcpServer, ByVal State As TcpClientStates, ByVal Ex As Exception)

            ' Only Connected and BCConnected count as connected, and the base constructor still
            ' requires a non-Nothing server.
            MyBase.New(Server, State = TcpClientStates.Connected OrElse State = TcpClientStates.BCConnected)

            mState = State
            mEx = Ex

        End Sub

    End Class
End Namespace
