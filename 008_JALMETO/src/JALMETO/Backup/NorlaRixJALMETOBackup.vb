' Acts as a SOAP client for a remote backup service: each public method packs its arguments into
' an object array in parameter order, hands it to the base SoapHttpClientProtocol under the
' operation's name, and casts the first returned value to the declared result type. Every
' operation also has a pair of asynchronous overloads that start the request through InvokeAsync,
' plus a private handler that turns the library's InvokeCompletedEventArgs into that operation's
' Completed event. The constructor reads the endpoint from application settings. The shadowed Url
' and UseDefaultCredentials properties share one flag that decides whether moving away from a
' localhost endpoint switches off default credentials that were turned on automatically. Beyond
' construction before use, the class imposes no call order: it checks no argument and keeps no
' state between calls except the URL, the credential flag and the cached callbacks.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports cc.NorlaRix.Remoting.JALMETO.Update

Namespace JALMETO.Backup
    
    ''' <summary>
    ''' Binds the proxy to one named SOAP binding, and every operation's SoapDocumentMethod
    ''' attribute repeats the same namespace for request and response, so a change of service
    ''' namespace has to be made in the binding and in each method attribute. DebuggerStepThrough
    ''' makes the debugger step over these members, so a breakpoint inside them is needed to stop
    ''' here. XmlInclude registers MarshalByRefObject with the XML serializer that writes and reads
    ''' the message bodies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NorlaRix.JALMETO.BackupSoap", [Namespace]:="http://backup.example"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MarshalByRefObject))>  _
    Public Class NorlaRixJALMETOBackup
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation keeps one completion callback in a field like this one. Its Async
        ''' overload creates the delegate on first use and reuses it afterwards, so repeated calls
        ''' do not build a new delegate, and every completion of that operation reaches the same
        ''' private handler.
        ''' </summary>
        Private SetDebugModeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HelloOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HelloYouOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AuthenticateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserAccountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private IsAuthenticatedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogOffOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLastErrorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CleanDirContentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendPartialFileStartOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendPartialFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendPartialFileEndOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPartialFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWebFileIdsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWebFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MatchFileIdsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendWebFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor has turned UseDefaultCredentials on for a localhost
        ''' endpoint. It becomes True as soon as the constructor finds a non-local URL or a caller
        ''' assigns UseDefaultCredentials. The Url setter uses it to tell automatic credentials from
        ''' chosen ones, and nothing sets it back to False after construction.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets up the endpoint and the credential flag once; later changes by the caller go
        ''' through the shadowed Url and UseDefaultCredentials properties below.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url property, so the credential rule in its setter
            ' already runs here. The value comes from the application settings, so the endpoint is
            ' changed in configuration rather than in code.
            Me.Url = Global.My.MySettings.Default.Leer_JALMETO_Exchanger_NorlaRix_JALMETO_Exchanger
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed setter, which also marks the flag True; that is why
                ' the next line has to come after this one.
                Me.UseDefaultCredentials = true
                ' Reset so that this automatic choice can be undone later by a Url change to a
                ' non-local endpoint. Swapping these two lines would leave the flag True and keep
                ' default credentials on after moving to a remote host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a non-local endpoint the credentials stay at the base class's setting and
                ' count as chosen, so later Url changes never touch them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than Overrides, so the credential rule runs only when Url is set through
        ''' a NorlaRixJALMETOBackup reference. Setting it through a SoapHttpClientProtocol variable
        ''' skips the rule.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears credentials only when all three hold: the current URL is local,
                ' credentials were switched on automatically, and the new URL is not local.
                ' Example: built on localhost port 8080 (credentials on, flag False), then Url set
                ' to a remote host, gives credentials off. AndAlso stops at the first False, so
                ' the new value is parsed only when the first two checks pass; if that parse
                ' throws, the base Url keeps its old value.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False, because the
                    ' shadowed setter would mark the value as chosen. The flag is not reset
                    ' afterwards, so pointing Url back at localhost does not turn credentials on
                    ' again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the check because the check has to see the old URL in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows like Url, so only assignments made through this class's type record the choice
        ''' in the flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the value already in effect, counts as explicit and
                ' stops the Url setter from ever clearing the credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised from its operation's private On...OperationCompleted
        ''' handler, once per asynchronous call that still has a subscriber when it finishes.
        ''' SetDebugMode and LogOff, which return nothing, use plain AsyncCompletedEventArgs; the
        ''' other operations use a typed args class built from the raw Results array.
        ''' </summary>
        Public Event SetDebugModeCompleted As SetDebugModeCompletedEventHandler
        
        Public Event HelloCompleted As HelloCompletedEventHandler
        
        Public Event HelloYouCompleted As HelloYouCompletedEventHandler
        
        Public Event AuthenticateCompleted As AuthenticateCompletedEventHandler
        
        Public Event GetUserAccountCompleted As GetUserAccountCompletedEventHandler
        
        Public Event IsAuthenticatedCompleted As IsAuthenticatedCompletedEventHandler
        
        Public Event LogOffCompleted As LogOffCompletedEventHandler
        
        Public Event GetInfoCompleted As GetInfoCompletedEventHandler
        
        Public Event GetLastErrorCompleted As GetLastErrorCompletedEventHandler
        
        Public Event CleanDirContentCompleted As CleanDirContentCompletedEventHandler
        
        Public Event SendPartialFileStartCompleted As SendPartialFileStartCompletedEventHandler
        
        Public Event SendPartialFileCompleted As SendPartialFileCompletedEventHandler
        
        Public Event SendPartialFileEndCompleted As SendPartialFileEndCompletedEventHandler
        
        Public Event GetPartialFileCompleted As GetPartialFileCompletedEventHandler
        
        Public Event GetWebFileIdsCompleted As GetWebFileIdsCompletedEventHandler
        
        Public Event GetWebFileCompleted As GetWebFileCompletedEventHandler
        
        Public Event MatchFileIdsCompleted As MatchFileIdsCompletedEventHandler
        
        Public Event SendWebFileCompleted As SendWebFileCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action and namespaces must match the service description. Document style with
        ''' Literal use and Wrapped parameters sends the arguments as child elements of one wrapper
        ''' element named after the operation, filled from the object array in the order given
        ''' below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/SetDebugMode", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetDebugMode(ByVal UserId As String)
            ' Results are ignored because the operation returns nothing; a SOAP fault reaches the
            ' caller as an exception from Invoke, not as a return value.
            Me.Invoke("SetDebugMode", New Object() {UserId})
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState; a caller who needs to cancel this call or tell overlapping
        ''' calls apart should use the overload that takes a userState.
        ''' </summary>
        Public Overloads Sub SetDebugModeAsync(ByVal UserId As String)
            Me.SetDebugModeAsync(UserId, Nothing)
        End Sub
        
        Public Overloads Sub SetDebugModeAsync(ByVal UserId As String, ByVal userState As Object)
            ' Binds the shared callback the first time any SetDebugMode call starts; later calls
            ' reuse the same delegate.
            If (Me.SetDebugModeOperationCompleted Is Nothing) Then
                Me.SetDebugModeOperationCompleted = AddressOf Me.OnSetDebugModeOperationCompleted
            End If
            ' Returns at once while the request runs in the background.
            ' OnSetDebugModeOperationCompleted receives the outcome, posted through the
            ' synchronization context that was current when the call started, which in a forms
            ' application is the UI thread.
            Me.InvokeAsync("SetDebugMode", New Object() {UserId}, Me.SetDebugModeOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetDebugModeOperationCompleted(ByVal arg As Object)
            ' Testing the hidden SetDebugModeCompletedEvent field skips building event args when
            ' nobody subscribed; with no handler the outcome, including any error, is dropped.
            If (Not (Me.SetDebugModeCompletedEvent) Is Nothing) Then
                ' The object arrives from the base class's completion path; its Results array is
                ' not used because this operation has no return value.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetDebugModeCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/Hello", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Hello(ByVal AppId As String, ByVal UserId As String) As String
            ' The array order AppId, UserId must follow the parameter order of this method,
            ' because the values are matched to message elements by position; results(0) holds the
            ' only return value, and CType turns a missing value into Nothing instead of throwing.
            Dim results() As Object = Me.Invoke("Hello", New Object() {AppId, UserId})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloAsync(ByVal AppId As String, ByVal UserId As String)
            Me.HelloAsync(AppId, UserId, Nothing)
        End Sub
        
        Public Overloads Sub HelloAsync(ByVal AppId As String, ByVal UserId As String, ByVal userState As Object)
            If (Me.HelloOperationCompleted Is Nothing) Then
                Me.HelloOperationCompleted = AddressOf Me.OnHelloOperationCompleted
            End If
            ' Sends the same argument array as the synchronous call, so both must change together;
            ' userState travels unchanged to the event args so a handler can tell which of several
            ' overlapping Hello calls finished.
            Me.InvokeAsync("Hello", New Object() {AppId, UserId}, Me.HelloOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed through as they are, so a handler has to check
                ' them itself before using the result in HelloCompletedEventArgs.
                RaiseEvent HelloCompleted(Me, New HelloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/HelloYou", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloYou(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
            ' Same pattern as Hello with Password as a third argument; the reply in results(0) is
            ' returned as a string.
            Dim results() As Object = Me.Invoke("HelloYou", New Object() {AppId, UserId, Password})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloYouAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String)
            Me.HelloYouAsync(AppId, UserId, Password, Nothing)
        End Sub
        
        Public Overloads Sub HelloYouAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal userState As Object)
            If (Me.HelloYouOperationCompleted Is Nothing) Then
                Me.HelloYouOperationCompleted = AddressOf Me.OnHelloYouOperationCompleted
            End If
            ' The three strings must keep the order AppId, UserId, Password here as in HelloYou,
            ' since all share the type String and a swap would not be caught by the compiler.
            Me.InvokeAsync("HelloYou", New Object() {AppId, UserId, Password}, Me.HelloYouOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloYouOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloYouCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw Results array in HelloYouCompletedEventArgs; the handler receives
                ' the same userState object that was passed to HelloYouAsync.
                RaiseEvent HelloYouCompleted(Me, New HelloYouCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/Authenticate", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Authenticate(ByVal UserId As String, ByVal PassId As String) As Boolean
            ' The reply is read as Boolean; CType of Nothing to Boolean gives False, so a missing
            ' value reads as False rather than raising.
            Dim results() As Object = Me.Invoke("Authenticate", New Object() {UserId, PassId})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub AuthenticateAsync(ByVal UserId As String, ByVal PassId As String)
            ' Starts Authenticate without a userState, so its completion can only be matched by
            ' the event sender, not by a state object.
            Me.AuthenticateAsync(UserId, PassId, Nothing)
        End Sub
        
        Public Overloads Sub AuthenticateAsync(ByVal UserId As String, ByVal PassId As String, ByVal userState As Object)
            If (Me.AuthenticateOperationCompleted Is Nothing) Then
                Me.AuthenticateOperationCompleted = AddressOf Me.OnAuthenticateOperationCompleted
            End If
            ' UserId and PassId go out in that order, mirroring the synchronous Authenticate.
            Me.InvokeAsync("Authenticate", New Object() {UserId, PassId}, Me.AuthenticateOperationCompleted, userState)
        End Sub
        
        Private Sub OnAuthenticateOperationCompleted(ByVal arg As Object)
            If (Not (Me.AuthenticateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean result is carried inside AuthenticateCompletedEventArgs from the
                ' Results array rather than unwrapped here.
                RaiseEvent AuthenticateCompleted(Me, New AuthenticateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/GetUserAccount", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserAccount(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
            ' Sends the same three arguments as HelloYou under a different operation name; the
            ' server's string reply is passed back unchanged.
            Dim results() As Object = Me.Invoke("GetUserAccount", New Object() {AppId, UserId, Password})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetUserAccountAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String)
            Me.GetUserAccountAsync(AppId, UserId, Password, Nothing)
        End Sub
        
        Public Overloads Sub GetUserAccountAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal userState As Object)
            If (Me.GetUserAccountOperationCompleted Is Nothing) Then
                Me.GetUserAccountOperationCompleted = AddressOf Me.OnGetUserAccountOperationCompleted
            End If
            ' As with the other operations, the callback is cached in
            ' GetUserAccountOperationCompleted on the first asynchronous call.
            Me.InvokeAsync("GetUserAccount", New Object() {AppId, UserId, Password}, Me.GetUserAccountOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserAccountOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserAccountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only raised when GetUserAccountCompleted has a handler; otherwise the reply is
                ' discarded.
                RaiseEvent GetUserAccountCompleted(Me, New GetUserAccountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/IsAuthenticated", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsAuthenticated(ByVal PassId As String) As Boolean
            ' Takes only the PassId; the client keeps no record of earlier Authenticate calls, so
            ' the caller must hold on to the PassId and send it again here.
            Dim results() As Object = Me.Invoke("IsAuthenticated", New Object() {PassId})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub IsAuthenticatedAsync(ByVal PassId As String)
            Me.IsAuthenticatedAsync(PassId, Nothing)
        End Sub
        
        Public Overloads Sub IsAuthenticatedAsync(ByVal PassId As String, ByVal userState As Object)
            If (Me.IsAuthenticatedOperationCompleted Is Nothing) Then
                Me.IsAuthenticatedOperationCompleted = AddressOf Me.OnIsAuthenticatedOperationCompleted
            End If
            ' A single-element argument array; the Boolean answer arrives later through
            ' IsAuthenticatedCompleted.
            Me.InvokeAsync("IsAuthenticated", New Object() {PassId}, Me.IsAuthenticatedOperationCompleted, userState)
        End Sub
        
        Private Sub OnIsAuthenticatedOperationCompleted(ByVal arg As Object)
            If (Not (Me.IsAuthenticatedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent IsAuthenticatedCompleted(Me, New IsAuthenticatedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/LogOff", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogOff(ByVal PassId As String)
            ' No value is returned; success is shown only by Invoke returning without an
            ' exception.
            Me.Invoke("LogOff", New Object() {PassId})
        End Sub
        
        Public Overloads Sub LogOffAsync(ByVal PassId As String)
            Me.LogOffAsync(PassId, Nothing)
        End Sub
        
        Public Overloads Sub LogOffAsync(ByVal PassId As String, ByVal userState As Object)
            If (Me.LogOffOperationCompleted Is Nothing) Then
                Me.LogOffOperationCompleted = AddressOf Me.OnLogOffOperationCompleted
            End If
            ' Completion of LogOffAsync is reported only through LogOffCompleted, which carries
            ' Error and Cancelled but no result.
            Me.InvokeAsync("LogOff", New Object() {PassId}, Me.LogOffOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogOffOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogOffCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses plain AsyncCompletedEventArgs because LogOff returns nothing; Results from
                ' invokeArgs is not passed on.
                RaiseEvent LogOffCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/GetInfo", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInfo(ByVal PassId As String, ByVal DevPw As String) As WSInfo
            Dim results() As Object = Me.Invoke("GetInfo", New Object() {PassId, DevPw})
            ' results(0) is cast to WSInfo from the imported Update namespace; CType throws
            ' InvalidCastException if the deserialized object is of another type, and returns
            ' Nothing if the reply had no value.
            Return CType(results(0),WSInfo)
        End Function
        
        Public Overloads Sub GetInfoAsync(ByVal PassId As String, ByVal DevPw As String)
            Me.GetInfoAsync(PassId, DevPw, Nothing)
        End Sub
        
        Public Overloads Sub GetInfoAsync(ByVal PassId As String, ByVal DevPw As String, ByVal userState As Object)
            If (Me.GetInfoOperationCompleted Is Nothing) Then
                Me.GetInfoOperationCompleted = AddressOf Me.OnGetInfoOperationCompleted
            End If
            ' PassId and DevPw are sent in that order, the same as in GetInfo.
            Me.InvokeAsync("GetInfo", New Object() {PassId, DevPw}, Me.GetInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The WSInfo result reaches the handler inside GetInfoCompletedEventArgs built
                ' from the Results array.
                RaiseEvent GetInfoCompleted(Me, New GetInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/GetLastError", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastError(ByVal DevPw As String) As String
            ' Takes only DevPw, with no PassId; the string returned is whatever the server
            ' reports.
            Dim results() As Object = Me.Invoke("GetLastError", New Object() {DevPw})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetLastErrorAsync(ByVal DevPw As String)
            Me.GetLastErrorAsync(DevPw, Nothing)
        End Sub
        
        Public Overloads Sub GetLastErrorAsync(ByVal DevPw As String, ByVal userState As Object)
            If (Me.GetLastErrorOperationCompleted Is Nothing) Then
                Me.GetLastErrorOperationCompleted = AddressOf Me.OnGetLastErrorOperationCompleted
            End If
            ' Same single-argument array as GetLastError; the string reply arrives through
            ' GetLastErrorCompleted.
            Me.InvokeAsync("GetLastError", New Object() {DevPw}, Me.GetLastErrorOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastErrorOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLastErrorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastErrorCompleted(Me, New GetLastErrorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/CleanDirContent", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CleanDirContent(ByVal PassId As String, ByVal DirName As String) As Boolean
            ' DirName is sent as given; the client does not check or normalize it, so an empty or
            ' Nothing directory name goes to the server as is.
            Dim results() As Object = Me.Invoke("CleanDirContent", New Object() {PassId, DirName})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CleanDirContentAsync(ByVal PassId As String, ByVal DirName As String)
            Me.CleanDirContentAsync(PassId, DirName, Nothing)
        End Sub
        
        Public Overloads Sub CleanDirContentAsync(ByVal PassId As String, ByVal DirName As String, ByVal userState As Object)
            If (Me.CleanDirContentOperationCompleted Is Nothing) Then
                Me.CleanDirContentOperationCompleted = AddressOf Me.OnCleanDirContentOperationCompleted
            End If
            ' Starts the request and returns; the Boolean outcome comes later through
            ' CleanDirContentCompleted.
            Me.InvokeAsync("CleanDirContent", New Object() {PassId, DirName}, Me.CleanDirContentOperationCompleted, userState)
        End Sub
        
        Private Sub OnCleanDirContentOperationCompleted(ByVal arg As Object)
            If (Not (Me.CleanDirContentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps Results, Error, Cancelled and UserState in
                ' CleanDirContentCompletedEventArgs for the handler.
                RaiseEvent CleanDirContentCompleted(Me, New CleanDirContentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/SendPartialFileStart", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendPartialFileStart(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As Integer
            Dim results() As Object = Me.Invoke("SendPartialFileStart", New Object() {PassId, DirName, WebFileId})
            ' The Integer reply is read with CType, which gives 0 when results(0) is Nothing.
            ' Nothing in this class links this call to the SendPartialFile and SendPartialFileEnd
            ' calls that take the same DirName; each is an independent request.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub SendPartialFileStartAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId)
            Me.SendPartialFileStartAsync(PassId, DirName, WebFileId, Nothing)
        End Sub
        
        Public Overloads Sub SendPartialFileStartAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal userState As Object)
            If (Me.SendPartialFileStartOperationCompleted Is Nothing) Then
                Me.SendPartialFileStartOperationCompleted = AddressOf Me.OnSendPartialFileStartOperationCompleted
            End If
            ' Argument order PassId, DirName, WebFileId matches SendPartialFileStart and must stay
            ' in step with it.
            Me.InvokeAsync("SendPartialFileStart", New Object() {PassId, DirName, WebFileId}, Me.SendPartialFileStartOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPartialFileStartOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendPartialFileStartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer result is passed on inside SendPartialFileStartCompletedEventArgs.
                RaiseEvent SendPartialFileStartCompleted(Me, New SendPartialFileStartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/SendPartialFile", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendPartialFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer) As Boolean
            ' NthPart is sent as an int element without a range check, so whether parts count from
            ' 0 or 1, and what happens on a repeated or skipped number, depends only on the caller
            ' and the server.
            Dim results() As Object = Me.Invoke("SendPartialFile", New Object() {PassId, DirName, WebFile, NthPart})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer)
            Me.SendPartialFileAsync(PassId, DirName, WebFile, NthPart, Nothing)
        End Sub
        
        Public Overloads Sub SendPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer, ByVal userState As Object)
            If (Me.SendPartialFileOperationCompleted Is Nothing) Then
                Me.SendPartialFileOperationCompleted = AddressOf Me.OnSendPartialFileOperationCompleted
            End If
            ' The WebFile object is serialized when the request is written, so changing it while
            ' the call is pending may affect what is sent.
            Me.InvokeAsync("SendPartialFile", New Object() {PassId, DirName, WebFile, NthPart}, Me.SendPartialFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPartialFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendPartialFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendPartialFileCompleted(Me, New SendPartialFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/SendPartialFileEnd", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendPartialFileEnd(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal NthPart As Integer) As Boolean
            ' Takes a WebFileId rather than a WebFile together with NthPart; the Boolean reply is
            ' read with CType, giving False for a missing value.
            Dim results() As Object = Me.Invoke("SendPartialFileEnd", New Object() {PassId, DirName, WebFileId, NthPart})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendPartialFileEndAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal NthPart As Integer)
            Me.SendPartialFileEndAsync(PassId, DirName, WebFileId, NthPart, Nothing)
        End Sub
        
        Public Overloads Sub SendPartialFileEndAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal NthPart As Integer, ByVal userState As Object)
            If (Me.SendPartialFileEndOperationCompleted Is Nothing) Then
                Me.SendPartialFileEndOperationCompleted = AddressOf Me.OnSendPartialFileEndOperationCompleted
            End If
            ' The four arguments follow the synchronous SendPartialFileEnd order; overlapping
            ' calls can be told apart only by userState.
            Me.InvokeAsync("SendPartialFileEnd", New Object() {PassId, DirName, WebFileId, NthPart}, Me.SendPartialFileEndOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPartialFileEndOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendPartialFileEndCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean result travels in SendPartialFileEndCompletedEventArgs via the
                ' Results array.
                RaiseEvent SendPartialFileEndCompleted(Me, New SendPartialFileEndCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/GetPartialFile", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPartialFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer) As WebFile
            ' Length and NthPart follow WebFileId in this order; both are Integer, so swapping
            ' them in the array would compile and silently send each value under the other's name.
            ' Zero or negative values go out unchecked.
            Dim results() As Object = Me.Invoke("GetPartialFile", New Object() {PassId, DirName, WebFileId, Length, NthPart})
            Return CType(results(0),WebFile)
        End Function
        
        Public Overloads Sub GetPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer)
            Me.GetPartialFileAsync(PassId, DirName, WebFileId, Length, NthPart, Nothing)
        End Sub
        
        Public Overloads Sub GetPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer, ByVal userState As Object)
            If (Me.GetPartialFileOperationCompleted Is Nothing) Then
                Me.GetPartialFileOperationCompleted = AddressOf Me.OnGetPartialFileOperationCompleted
            End If
            ' Same five-element array as GetPartialFile; keep the two lists identical when a
            ' parameter is added or moved.
            Me.InvokeAsync("GetPartialFile", New Object() {PassId, DirName, WebFileId, Length, NthPart}, Me.GetPartialFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPartialFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPartialFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The WebFile piece reaches the handler inside GetPartialFileCompletedEventArgs.
                RaiseEvent GetPartialFileCompleted(Me, New GetPartialFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/GetWebFileIds", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebFileIds(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String) As WebFileId()
            ' results(0) is cast to an array of WebFileId; CType leaves Nothing as Nothing, so a
            ' reply without the array gives Nothing rather than an empty array, and callers should
            ' handle both.
            Dim results() As Object = Me.Invoke("GetWebFileIds", New Object() {PassId, DirName, Pattern})
            Return CType(results(0),WebFileId())
        End Function
        
        Public Overloads Sub GetWebFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String)
            Me.GetWebFileIdsAsync(PassId, DirName, Pattern, Nothing)
        End Sub
        
        Public Overloads Sub GetWebFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String, ByVal userState As Object)
            If (Me.GetWebFileIdsOperationCompleted Is Nothing) Then
                Me.GetWebFileIdsOperationCompleted = AddressOf Me.OnGetWebFileIdsOperationCompleted
            End If
            ' Pattern is passed through as text; the client applies no matching of its own.
            Me.InvokeAsync("GetWebFileIds", New Object() {PassId, DirName, Pattern}, Me.GetWebFileIdsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebFileIdsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebFileIdsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The WebFileId array arrives in GetWebFileIdsCompletedEventArgs built from
                ' Results.
                RaiseEvent GetWebFileIdsCompleted(Me, New GetWebFileIdsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/GetWebFile", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As WebFile
            Dim results() As Object = Me.Invoke("GetWebFile", New Object() {PassId, DirName, WebFileId})
            ' Returns the whole WebFile in one reply, unlike GetPartialFile, which fetches it in
            ' pieces.
            Return CType(results(0),WebFile)
        End Function
        
        Public Overloads Sub GetWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId)
            Me.GetWebFileAsync(PassId, DirName, WebFileId, Nothing)
        End Sub
        
        Public Overloads Sub GetWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal userState As Object)
            If (Me.GetWebFileOperationCompleted Is Nothing) Then
                Me.GetWebFileOperationCompleted = AddressOf Me.OnGetWebFileOperationCompleted
            End If
            ' PassId, DirName, WebFileId in the same order as GetWebFile; the WebFile result
            ' arrives through GetWebFileCompleted.
            Me.InvokeAsync("GetWebFile", New Object() {PassId, DirName, WebFileId}, Me.GetWebFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebFileCompleted(Me, New GetWebFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/MatchFileIds", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MatchFileIds(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds() As WebFileId) As WebFileId()
            ' The whole WebFileIds array goes out as one argument; the client neither filters nor
            ' removes duplicates, so the meaning of the returned array depends only on the server.
            Dim results() As Object = Me.Invoke("MatchFileIds", New Object() {PassId, DirName, WebFileIds})
            Return CType(results(0),WebFileId())
        End Function
        
        Public Overloads Sub MatchFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds() As WebFileId)
            Me.MatchFileIdsAsync(PassId, DirName, WebFileIds, Nothing)
        End Sub
        
        Public Overloads Sub MatchFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds() As WebFileId, ByVal userState As Object)
            If (Me.MatchFileIdsOperationCompleted Is Nothing) Then
                Me.MatchFileIdsOperationCompleted = AddressOf Me.OnMatchFileIdsOperationCompleted
            End If
            ' The array is sent as it stands at the time the request is serialized; the reply is
            ' another WebFileId array.
            Me.InvokeAsync("MatchFileIds", New Object() {PassId, DirName, WebFileIds}, Me.MatchFileIdsOperationCompleted, userState)
        End Sub
        
        Private Sub OnMatchFileIdsOperationCompleted(ByVal arg As Object)
            If (Not (Me.MatchFileIdsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is handed to MatchFileIdsCompletedEventArgs unchanged; Error and
                ' Cancelled must be checked by the handler.
                RaiseEvent MatchFileIdsCompleted(Me, New MatchFileIdsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://backup.example/SendWebFile", RequestNamespace:="http://backup.example", ResponseNamespace:="http://backup.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendWebFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile) As Boolean
            ' Sends the whole WebFile in a single request, unlike the SendPartialFile sequence, so
            ' the message size grows with the serialized WebFile.
            Dim results() As Object = Me.Invoke("SendWebFile", New Object() {PassId, DirName, WebFile})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile)
            Me.SendWebFileAsync(PassId, DirName, WebFile, Nothing)
        End Sub
        
        Public Overloads Sub SendWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal userState As Object)
            If (Me.SendWebFileOperationCompleted Is Nothing) Then
                Me.SendWebFileOperationCompleted = AddressOf Me.OnSendWebFileOperationCompleted
            End If
            ' Starts the single-request upload; the Boolean outcome comes through
            ' SendWebFileCompleted.
            Me.InvokeAsync("SendWebFile", New Object() {PassId, DirName, WebFile}, Me.SendWebFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendWebFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendWebFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Last of the per-operation handlers; like the others it builds the event args
                ' only when a subscriber exists.
                RaiseEvent SendWebFileCompleted(Me, New SendWebFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels a pending asynchronous call started with the
        ''' same userState; the operation's Completed event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as a local endpoint for the credential rule in the
        ''' constructor and the Url setter. A missing URL returns False before any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string, and the
            ' exception reaches the constructor or the Url setter that called this method.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            ' Both tests must pass: a port of at least 1024 and the host text localhost in any
            ' letter case. Example: port 8080 with host LOCALHOST gives True; port 443 with host
            ' localhost gives False; a loopback IP address gives False because only the host name
            ' text is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host, or localhost on a port below 1024, counts as remote.
            Return false
        End Function
    End Class
    
End Namespace
