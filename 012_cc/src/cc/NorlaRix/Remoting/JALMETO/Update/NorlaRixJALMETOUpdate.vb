Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cc.NorlaRix.Remoting.JALMETO.Update
    
    ''' <summary>
    ''' SOAP client for the update service, built on SoapHttpClientProtocol. Every operation comes
    ''' as three public members and one private handler: a blocking method, two Async overloads, and
    ''' a completion handler that raises the matching event. The binding name and namespace here
    ''' must match the service description. DebuggerStepThrough makes the debugger step over all of
    ''' these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MarshalByRefObject)),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NorlaRix.JALMETO.UpdateSoap", [Namespace]:="http://Update.example"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Class NorlaRixJALMETOUpdate
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached callback per operation. Each Async method creates its own the first time it
        ''' runs and reuses it on later calls.
        ''' </summary>
        Private SetDebugModeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs HelloAsync only. Both HelloAsync overloads end in the three-argument one, so this
        ''' field is filled on the first async Hello call of either form.
        ''' </summary>
        Private HelloOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Used by TraceAsync. Its handler raises TraceCompleted with plain
        ''' AsyncCompletedEventArgs, since Trace has no reply to carry.
        ''' </summary>
        Private TraceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs HelloYouAsync. Like each field in this group it belongs to one proxy instance, so
        ''' separate instances never share a callback.
        ''' </summary>
        Private HelloYouOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs AuthenticateAsync. Its handler passes the response Results and any error to
        ''' AuthenticateCompleted together.
        ''' </summary>
        Private AuthenticateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetUserAccountAsync. It stays Nothing on an instance that only ever uses the
        ''' blocking GetUserAccount.
        ''' </summary>
        Private GetUserAccountOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs IsAuthenticatedAsync, which sends a single PassId string.
        ''' </summary>
        Private IsAuthenticatedOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs LogOffAsync. LogOff, SetDebugMode and Trace are the three operations with no
        ''' reply, and each of their handlers builds plain AsyncCompletedEventArgs.
        ''' </summary>
        Private LogOffOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetInfoAsync, whose reply is a single WSInfo object.
        ''' </summary>
        Private GetInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetLastErrorAsync, the one operation that sends DevPw with no other argument.
        ''' </summary>
        Private GetLastErrorOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs CleanDirContentAsync.
        ''' </summary>
        Private CleanDirContentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs SendPartialFileStartAsync. The start, middle and end steps of a partial upload
        ''' each keep their own callback and event, so their completions arrive separately, in
        ''' whatever order the calls finish.
        ''' </summary>
        Private SendPartialFileStartOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs SendPartialFileAsync. One delegate serves every part sent from this instance, so
        ''' userState is the only thing that tells their completions apart.
        ''' </summary>
        Private SendPartialFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs SendPartialFileEndAsync.
        ''' </summary>
        Private SendPartialFileEndOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetPartialFileAsync, which returns one WebFile per call.
        ''' </summary>
        Private GetPartialFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetSubDirectoryNamesAsync.
        ''' </summary>
        Private GetSubDirectoryNamesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetDirectoryTreeAsync.
        ''' </summary>
        Private GetDirectoryTreeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetWebFileIdsAsync.
        ''' </summary>
        Private GetWebFileIdsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs GetWebFileAsync.
        ''' </summary>
        Private GetWebFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs CreateDirAsync.
        ''' </summary>
        Private CreateDirOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs MoveToBackupAsync.
        ''' </summary>
        Private MoveToBackupOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs MatchFileIdsAsync.
        ''' </summary>
        Private MatchFileIdsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Backs SendWebFileAsync, which sends one whole WebFile per call, unlike the three partial
        ''' steps.
        ''' </summary>
        Private SendWebFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while UseDefaultCredentials holds the value set by the constructor's
        ''' localhost rule. It becomes true once the caller assigns the property, or when the
        ''' starting URL is not local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from application settings once per construction, so a later change to
        ''' that setting affects only proxies created afterwards. Assigning Me.Url runs the shadowed
        ''' setter below, not the base property directly.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, so the base Url and the base credential flag hold
            ' their base defaults by the time the settings value is assigned.
            MyBase.New
            ' The settings value is parsed by IsLocalFileSystemWebService on the next line. A
            ' relative or malformed URL in the settings therefore makes construction throw
            ' UriFormatException.
            Me.Url = Global.My.MySettings.Default.NorlaRix_Remoting_JALMETO_Update_NorlaRix_JALMETO_Update
            ' Localhost on port 8080 takes the first branch. Localhost with no port, which means
            ' 80 for http, or any other host takes Else and leaves UseDefaultCredentials at
            ' whatever the base class holds.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Default credentials are switched on only for a localhost URL on port 1024 or
                ' higher. The flag below marks this as not chosen by the caller, which lets the
                ' Url setter switch the credentials off again.
                Me.UseDefaultCredentials = true
                ' The shadowed UseDefaultCredentials setter called on the line above always sets
                ' this flag to true, so this reset must come after it. If the two lines were
                ' swapped, a later move of Url off localhost would keep sending default
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other starting URL counts as an explicit choice, so the Url setter never
                ' touches UseDefaultCredentials on this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared Shadows, not Overrides, so the credential rule runs only when the proxy is used
        ''' through this class's own type. Code that holds it as SoapHttpClientProtocol sets the
        ''' base Url directly and skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Nothing is cached here. The getter returns the base value, which the setter
                ' below writes last.
                Return MyBase.Url
            End Get
            Set
                ' Credentials are dropped only when all three hold: the current URL is local, the
                ' caller never set UseDefaultCredentials, and the new URL is not local. Moving
                ' from localhost on port 8080 to another host turns them off. Moving from
                ' localhost on port 8080 to localhost on port 9090 leaves them on. Because AndAlso
                ' stops at the first false test, the new value is parsed only in that first case.
                ' Only then can a malformed value throw UriFormatException, and it throws before
                ' anything is stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written through MyBase so the flag stays false. Going through Me would mark
                    ' the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check above, which must read the previous base Url.
                ' Assigning first would make the check compare the new value with itself.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller picked a value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' The getter adds nothing, and reading the value does not mark the choice as
                ' explicit.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written first and the flag second, so by the time the flag is
                ' true the base already holds the caller's choice.
                MyBase.UseDefaultCredentials = value
                ' Set on every assignment, even one that repeats the current value, and never
                ' cleared again by this class. From then on, changes to Url leave the credentials
                ' alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Events fire only from the private completion handlers, and so only after an Async call.
        ''' The blocking methods never raise them.
        ''' </summary>
        Public Event SetDebugModeCompleted As SetDebugModeCompletedEventHandler
        
        ''' <summary>
        ''' The handler checks for subscribers only when HelloAsync finishes. A handler added after
        ''' the call starts but before it completes still receives that result.
        ''' </summary>
        Public Event HelloCompleted As HelloCompletedEventHandler
        
        ''' <summary>
        ''' Carries no reply, only Error, Cancelled and UserState, because Trace returns nothing.
        ''' </summary>
        Public Event TraceCompleted As TraceCompletedEventHandler
        
        ''' <summary>
        ''' Raised once for each HelloYouAsync call that has a subscriber at the moment it
        ''' completes.
        ''' </summary>
        Public Event HelloYouCompleted As HelloYouCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnAuthenticateOperationCompleted with the response Results together with the
        ''' call's Error, Cancelled and UserState.
        ''' </summary>
        Public Event AuthenticateCompleted As AuthenticateCompletedEventHandler
        
        ''' <summary>
        ''' Handlers run on the synchronization context that was current when GetUserAccountAsync
        ''' was called.
        ''' </summary>
        Public Event GetUserAccountCompleted As GetUserAccountCompletedEventHandler
        
        ''' <summary>
        ''' Fires for IsAuthenticatedAsync calls only. The blocking IsAuthenticated returns its
        ''' Boolean directly instead.
        ''' </summary>
        Public Event IsAuthenticatedCompleted As IsAuthenticatedCompletedEventHandler
        
        ''' <summary>
        ''' Uses plain AsyncCompletedEventArgs, like SetDebugModeCompleted and TraceCompleted.
        ''' </summary>
        Public Event LogOffCompleted As LogOffCompletedEventHandler
        
        ''' <summary>
        ''' Carries the Results from which the WSInfo reply of an async GetInfo call is read.
        ''' </summary>
        Public Event GetInfoCompleted As GetInfoCompletedEventHandler
        
        Public Event GetLastErrorCompleted As GetLastErrorCompletedEventHandler
        
        ''' <summary>
        ''' One event serves every pending CleanDirContentAsync call, so handlers tell calls apart
        ''' through UserState.
        ''' </summary>
        Public Event CleanDirContentCompleted As CleanDirContentCompletedEventHandler
        
        ''' <summary>
        ''' Each partial upload step has its own completed event. Subscribe to all three to follow
        ''' an upload that is driven asynchronously.
        ''' </summary>
        Public Event SendPartialFileStartCompleted As SendPartialFileStartCompletedEventHandler
        
        Public Event SendPartialFileCompleted As SendPartialFileCompletedEventHandler
        
        Public Event SendPartialFileEndCompleted As SendPartialFileEndCompletedEventHandler
        
        ''' <summary>
        ''' Fires once per requested part, so a download of several parts raises it once for each
        ''' GetPartialFileAsync call.
        ''' </summary>
        Public Event GetPartialFileCompleted As GetPartialFileCompletedEventHandler
        
        Public Event GetSubDirectoryNamesCompleted As GetSubDirectoryNamesCompletedEventHandler
        
        Public Event GetDirectoryTreeCompleted As GetDirectoryTreeCompletedEventHandler
        
        Public Event GetWebFileIdsCompleted As GetWebFileIdsCompletedEventHandler
        
        Public Event GetWebFileCompleted As GetWebFileCompletedEventHandler
        
        ''' <summary>
        ''' Raised with the outcome of CreateDirAsync, including its Error when the call failed.
        ''' </summary>
        Public Event CreateDirCompleted As CreateDirCompletedEventHandler
        
        Public Event MoveToBackupCompleted As MoveToBackupCompletedEventHandler
        
        ''' <summary>
        ''' Fires after MatchFileIdsAsync completes, carrying the returned id array in its Results.
        ''' </summary>
        Public Event MatchFileIdsCompleted As MatchFileIdsCompletedEventHandler
        
        ''' <summary>
        ''' The last completed event. Like every event here, it has no subscriber unless the caller
        ''' attaches one.
        ''' </summary>
        Public Event SendWebFileCompleted As SendWebFileCompletedEventHandler
        
        ''' <summary>
        ''' The action URI and both namespaces must agree with the server. Every other operation
        ''' repeats this attribute with only the action name changed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/SetDebugMode", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetDebugMode(ByVal UserId As String)
            ' The string passed to Invoke must equal this method's own name, because the base
            ' class finds the SOAP attribute by looking up the method with that name. The array
            ' order must match the parameter order. In wrapped literal style the parameter names
            ' become XML element names, so renaming a parameter changes the message sent. A SOAP
            ' fault or HTTP failure leaves Invoke as an exception. This operation returns no
            ' value, so only an exception signals failure.
            Me.Invoke("SetDebugMode", New Object() {UserId})
        End Sub
        
        ''' <summary>
        ''' Two calls made through this overload while both are pending carry the same Nothing
        ''' userState, so their completions cannot be told apart in the event.
        ''' </summary>
        Public Overloads Sub SetDebugModeAsync(ByVal UserId As String)
            ' Passes Nothing as userState, so the completed event carries no caller state.
            Me.SetDebugModeAsync(UserId, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back unchanged in the completed event, and it is the key CancelAsync
        ''' uses. Give each pending call its own object when more than one may be in flight.
        ''' </summary>
        Public Overloads Sub SetDebugModeAsync(ByVal UserId As String, ByVal userState As Object)
            ' The test and the assignment are not locked. If two threads race here, each may
            ' assign a delegate, but both target the same handler, so either one works.
            If (Me.SetDebugModeOperationCompleted Is Nothing) Then
                ' Created once per instance and reused, so repeated calls do not build new
                ' delegates.
                Me.SetDebugModeOperationCompleted = AddressOf Me.OnSetDebugModeOperationCompleted
            End If
            ' The base class captures the synchronization context that is current here. The
            ' completion handler, and so the event, run on that context; a call started on a
            ' Windows Forms UI thread completes on that thread.
            Me.InvokeAsync("SetDebugMode", New Object() {UserId}, Me.SetDebugModeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this once the async SetDebugMode call ends, whether it succeeded,
        ''' failed or was cancelled. The test on SetDebugModeCompletedEvent reads the delegate field
        ''' that VB generates for the event, which is Nothing while no handler is attached.
        ''' </summary>
        Private Sub OnSetDebugModeOperationCompleted(ByVal arg As Object)
            ' With no subscribers the outcome is dropped, including any error. An async call never
            ' throws its failure to the caller; the failure reaches the caller only as the event's
            ' Error property.
            If (Not (Me.SetDebugModeCompletedEvent) Is Nothing) Then
                ' The base class hands its callback an InvokeCompletedEventArgs, which is why the
                ' plain Object can be cast here without a type test.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This operation has no return value, so plain AsyncCompletedEventArgs carries
                ' only Error, Cancelled and UserState.
                RaiseEvent SetDebugModeCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Literal use with Wrapped style puts both parameters inside one element named after the
        ''' operation, as child elements named AppId and UserId.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/Hello", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Hello(ByVal AppId As String, ByVal UserId As String) As String
            ' Values are matched to parameters by position, so AppId must stay first. Swapping
            ' them would send each value under the other's element name.
            Dim results() As Object = Me.Invoke("Hello", New Object() {AppId, UserId})
            ' The single return value is the first element of the results array.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing for userState, the same way every short Async overload in this
        ''' class does.
        ''' </summary>
        Public Overloads Sub HelloAsync(ByVal AppId As String, ByVal UserId As String)
            Me.HelloAsync(AppId, UserId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call and returns at once. The reply arrives only through HelloCompleted.
        ''' </summary>
        Public Overloads Sub HelloAsync(ByVal AppId As String, ByVal UserId As String, ByVal userState As Object)
            ' The same lazy, once-per-instance delegate setup as in SetDebugModeAsync.
            If (Me.HelloOperationCompleted Is Nothing) Then
                Me.HelloOperationCompleted = AddressOf Me.OnHelloOperationCompleted
            End If
            ' A SOAP fault or an HTTP failure is delivered as the event's Error rather than thrown
            ' from this method.
            Me.InvokeAsync("Hello", New Object() {AppId, UserId}, Me.HelloOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Unlike the SetDebugMode handler, this one forwards Results, because Hello has a reply.
        ''' </summary>
        Private Sub OnHelloOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args receive the whole Results array; the return value is its first
                ' element.
                RaiseEvent HelloCompleted(Me, New HelloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The wrapped request carries four children, named PassId, AppId, DirName and Args after
        ''' the parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/Trace", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Trace(ByVal PassId As String, ByVal AppId As String, ByVal DirName As String, ByVal Args As String)
            ' Sends four strings in this fixed order. No result comes back; only an exception
            ' signals failure.
            Me.Invoke("Trace", New Object() {PassId, AppId, DirName, Args})
        End Sub
        
        ''' <summary>
        ''' Forwards all four strings unchanged, adding Nothing as userState.
        ''' </summary>
        Public Overloads Sub TraceAsync(ByVal PassId As String, ByVal AppId As String, ByVal DirName As String, ByVal Args As String)
            Me.TraceAsync(PassId, AppId, DirName, Args, Nothing)
        End Sub
        
        ''' <summary>
        ''' The strings are packed in the same order as in Trace, so the blocking and async forms
        ''' send identical requests.
        ''' </summary>
        Public Overloads Sub TraceAsync(ByVal PassId As String, ByVal AppId As String, ByVal DirName As String, ByVal Args As String, ByVal userState As Object)
            If (Me.TraceOperationCompleted Is Nothing) Then
                Me.TraceOperationCompleted = AddressOf Me.OnTraceOperationCompleted
            End If
            Me.InvokeAsync("Trace", New Object() {PassId, AppId, DirName, Args}, Me.TraceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' No Results are forwarded, because Trace returns nothing.
        ''' </summary>
        Private Sub OnTraceOperationCompleted(ByVal arg As Object)
            If (Not (Me.TraceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TraceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' HelloYou sends the same AppId and UserId as Hello, with Password added as a third
        ''' argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/HelloYou", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloYou(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
            Dim results() As Object = Me.Invoke("HelloYou", New Object() {AppId, UserId, Password})
            ' A Nothing reply passes through CType as Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloYouAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String)
            Me.HelloYouAsync(AppId, UserId, Password, Nothing)
        End Sub
        
        ''' <summary>
        ''' Packs AppId, UserId and Password in the same order as the blocking HelloYou.
        ''' </summary>
        Public Overloads Sub HelloYouAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal userState As Object)
            If (Me.HelloYouOperationCompleted Is Nothing) Then
                Me.HelloYouOperationCompleted = AddressOf Me.OnHelloYouOperationCompleted
            End If
            Me.InvokeAsync("HelloYou", New Object() {AppId, UserId, Password}, Me.HelloYouOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the reply string inside Results to HelloYouCompleted subscribers.
        ''' </summary>
        Private Sub OnHelloYouOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloYouCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloYouCompleted(Me, New HelloYouCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes UserId first and PassId second, the reverse of most operations below, which put
        ''' PassId first.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/Authenticate", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Authenticate(ByVal UserId As String, ByVal PassId As String) As Boolean
            ' The array order UserId, PassId must match the parameter order exactly. Both are
            ' strings, so a swap would still compile.
            Dim results() As Object = Me.Invoke("Authenticate", New Object() {UserId, PassId})
            ' Unboxes the reply. A False here is the server's answer, while transport and SOAP
            ' failures surface as exceptions from Invoke instead.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub AuthenticateAsync(ByVal UserId As String, ByVal PassId As String)
            Me.AuthenticateAsync(UserId, PassId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the same request as Authenticate. The Boolean reply reaches the caller only
        ''' through AuthenticateCompleted.
        ''' </summary>
        Public Overloads Sub AuthenticateAsync(ByVal UserId As String, ByVal PassId As String, ByVal userState As Object)
            If (Me.AuthenticateOperationCompleted Is Nothing) Then
                Me.AuthenticateOperationCompleted = AddressOf Me.OnAuthenticateOperationCompleted
            End If
            Me.InvokeAsync("Authenticate", New Object() {UserId, PassId}, Me.AuthenticateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards Results, so subscribers get the server's Boolean answer together with any
        ''' error.
        ''' </summary>
        Private Sub OnAuthenticateOperationCompleted(ByVal arg As Object)
            If (Not (Me.AuthenticateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AuthenticateCompleted(Me, New AuthenticateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same three strings as HelloYou, in the same order, but under a different
        ''' action name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetUserAccount", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserAccount(ByVal AppId As String, ByVal UserId As String, ByVal Password As String) As String
            Dim results() As Object = Me.Invoke("GetUserAccount", New Object() {AppId, UserId, Password})
            ' The string reply is returned as deserialized, with no parsing in this class.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetUserAccountAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String)
            Me.GetUserAccountAsync(AppId, UserId, Password, Nothing)
        End Sub
        
        ''' <summary>
        ''' AppId, UserId and Password go into the array in the order the blocking GetUserAccount
        ''' uses.
        ''' </summary>
        Public Overloads Sub GetUserAccountAsync(ByVal AppId As String, ByVal UserId As String, ByVal Password As String, ByVal userState As Object)
            If (Me.GetUserAccountOperationCompleted Is Nothing) Then
                Me.GetUserAccountOperationCompleted = AddressOf Me.OnGetUserAccountOperationCompleted
            End If
            Me.InvokeAsync("GetUserAccount", New Object() {AppId, UserId, Password}, Me.GetUserAccountOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserAccountOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserAccountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserAccountCompleted(Me, New GetUserAccountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Asks about a single PassId. The proxy keeps no sign-in state of its own, so whatever
        ''' PassId string the caller passes is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/IsAuthenticated", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsAuthenticated(ByVal PassId As String) As Boolean
            Dim results() As Object = Me.Invoke("IsAuthenticated", New Object() {PassId})
            ' Unboxes the Boolean reply. Failures throw from Invoke instead of producing False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub IsAuthenticatedAsync(ByVal PassId As String)
            Me.IsAuthenticatedAsync(PassId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The async form sends the same single PassId and reports through
        ''' IsAuthenticatedCompleted.
        ''' </summary>
        Public Overloads Sub IsAuthenticatedAsync(ByVal PassId As String, ByVal userState As Object)
            If (Me.IsAuthenticatedOperationCompleted Is Nothing) Then
                Me.IsAuthenticatedOperationCompleted = AddressOf Me.OnIsAuthenticatedOperationCompleted
            End If
            Me.InvokeAsync("IsAuthenticated", New Object() {PassId}, Me.IsAuthenticatedOperationCompleted, userState)
        End Sub
        
        Private Sub OnIsAuthenticatedOperationCompleted(ByVal arg As Object)
            If (Not (Me.IsAuthenticatedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent IsAuthenticatedCompleted(Me, New IsAuthenticatedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nothing in this class clears or remembers a PassId after LogOff. Later calls send
        ''' whatever PassId the caller passes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/LogOff", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogOff(ByVal PassId As String)
            ' The server returns nothing. A failed sign-off shows up only as an exception from
            ' Invoke.
            Me.Invoke("LogOff", New Object() {PassId})
        End Sub
        
        Public Overloads Sub LogOffAsync(ByVal PassId As String)
            Me.LogOffAsync(PassId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The outcome arrives only through LogOffCompleted, whose Error is the only sign of
        ''' failure.
        ''' </summary>
        Public Overloads Sub LogOffAsync(ByVal PassId As String, ByVal userState As Object)
            If (Me.LogOffOperationCompleted Is Nothing) Then
                Me.LogOffOperationCompleted = AddressOf Me.OnLogOffOperationCompleted
            End If
            Me.InvokeAsync("LogOff", New Object() {PassId}, Me.LogOffOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogOffOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogOffCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogOffCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Pairs PassId with DevPw. The reply is deserialized into WSInfo through that type's own
        ''' XML mapping.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetInfo", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInfo(ByVal PassId As String, ByVal DevPw As String) As WSInfo
            Dim results() As Object = Me.Invoke("GetInfo", New Object() {PassId, DevPw})
            ' A Nothing reply comes back as Nothing.
            Return CType(results(0),WSInfo)
        End Function
        
        Public Overloads Sub GetInfoAsync(ByVal PassId As String, ByVal DevPw As String)
            Me.GetInfoAsync(PassId, DevPw, Nothing)
        End Sub
        
        ''' <summary>
        ''' PassId and DevPw are packed in the same order as in the blocking GetInfo.
        ''' </summary>
        Public Overloads Sub GetInfoAsync(ByVal PassId As String, ByVal DevPw As String, ByVal userState As Object)
            If (Me.GetInfoOperationCompleted Is Nothing) Then
                Me.GetInfoOperationCompleted = AddressOf Me.OnGetInfoOperationCompleted
            End If
            Me.InvokeAsync("GetInfo", New Object() {PassId, DevPw}, Me.GetInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetInfoCompleted(Me, New GetInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends DevPw alone, so the proxy requires no PassId for this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetLastError", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastError(ByVal DevPw As String) As String
            Dim results() As Object = Me.Invoke("GetLastError", New Object() {DevPw})
            ' Returns the reply string as deserialized.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetLastErrorAsync(ByVal DevPw As String)
            Me.GetLastErrorAsync(DevPw, Nothing)
        End Sub
        
        Public Overloads Sub GetLastErrorAsync(ByVal DevPw As String, ByVal userState As Object)
            If (Me.GetLastErrorOperationCompleted Is Nothing) Then
                Me.GetLastErrorOperationCompleted = AddressOf Me.OnGetLastErrorOperationCompleted
            End If
            Me.InvokeAsync("GetLastError", New Object() {DevPw}, Me.GetLastErrorOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastErrorOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLastErrorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastErrorCompleted(Me, New GetLastErrorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DirName is sent exactly as given. This proxy does no path checks or normalisation, so
        ''' those are left to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/CleanDirContent", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CleanDirContent(ByVal PassId As String, ByVal DirName As String) As Boolean
            Dim results() As Object = Me.Invoke("CleanDirContent", New Object() {PassId, DirName})
            ' The Boolean reply is unboxed. A call that fails throws from Invoke rather than
            ' returning False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CleanDirContentAsync(ByVal PassId As String, ByVal DirName As String)
            Me.CleanDirContentAsync(PassId, DirName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Reports through CleanDirContentCompleted. Use a distinct userState per directory when
        ''' several cleanings run at once.
        ''' </summary>
        Public Overloads Sub CleanDirContentAsync(ByVal PassId As String, ByVal DirName As String, ByVal userState As Object)
            If (Me.CleanDirContentOperationCompleted Is Nothing) Then
                Me.CleanDirContentOperationCompleted = AddressOf Me.OnCleanDirContentOperationCompleted
            End If
            Me.InvokeAsync("CleanDirContent", New Object() {PassId, DirName}, Me.CleanDirContentOperationCompleted, userState)
        End Sub
        
        Private Sub OnCleanDirContentOperationCompleted(ByVal arg As Object)
            If (Not (Me.CleanDirContentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CleanDirContentCompleted(Me, New CleanDirContentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This class keeps no state between SendPartialFileStart, SendPartialFile and
        ''' SendPartialFileEnd, so the order of these calls and the values passed between them are
        ''' up to the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/SendPartialFileStart", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendPartialFileStart(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As Integer
            ' PassId, DirName and the WebFileId object go in that order. WebFileId is serialized
            ' through its own XML mapping.
            Dim results() As Object = Me.Invoke("SendPartialFileStart", New Object() {PassId, DirName, WebFileId})
            ' The Integer reply is handed back unchanged. This class gives it no meaning and does
            ' not feed it into later calls.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub SendPartialFileStartAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId)
            Me.SendPartialFileStartAsync(PassId, DirName, WebFileId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The async form of the start step. Its Integer reply arrives in
        ''' SendPartialFileStartCompleted.
        ''' </summary>
        Public Overloads Sub SendPartialFileStartAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal userState As Object)
            If (Me.SendPartialFileStartOperationCompleted Is Nothing) Then
                Me.SendPartialFileStartOperationCompleted = AddressOf Me.OnSendPartialFileStartOperationCompleted
            End If
            Me.InvokeAsync("SendPartialFileStart", New Object() {PassId, DirName, WebFileId}, Me.SendPartialFileStartOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPartialFileStartOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendPartialFileStartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendPartialFileStartCompleted(Me, New SendPartialFileStartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' NthPart is sent as given, with no range or order check here. Parts sent out of order or
        ''' twice reach the server unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/SendPartialFile", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendPartialFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer) As Boolean
            ' NthPart is boxed into the Object array. Its element name comes from the parameter
            ' name, so renaming NthPart changes the request.
            Dim results() As Object = Me.Invoke("SendPartialFile", New Object() {PassId, DirName, WebFile, NthPart})
            ' The Boolean reply is unboxed. Failures throw instead of returning False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer)
            Me.SendPartialFileAsync(PassId, DirName, WebFile, NthPart, Nothing)
        End Sub
        
        ''' <summary>
        ''' Each part started this way completes through SendPartialFileCompleted. Give each part
        ''' its own userState to tell the completions apart.
        ''' </summary>
        Public Overloads Sub SendPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal NthPart As Integer, ByVal userState As Object)
            If (Me.SendPartialFileOperationCompleted Is Nothing) Then
                Me.SendPartialFileOperationCompleted = AddressOf Me.OnSendPartialFileOperationCompleted
            End If
            Me.InvokeAsync("SendPartialFile", New Object() {PassId, DirName, WebFile, NthPart}, Me.SendPartialFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPartialFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendPartialFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendPartialFileCompleted(Me, New SendPartialFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ends with a WebFileId and a part number rather than a WebFile, and takes the same
        ''' argument shape as SendPartialFile otherwise.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/SendPartialFileEnd", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendPartialFileEnd(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal NthPart As Integer) As Boolean
            ' The order PassId, DirName, WebFileId, NthPart matches the parameter list.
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
            Me.InvokeAsync("SendPartialFileEnd", New Object() {PassId, DirName, WebFileId, NthPart}, Me.SendPartialFileEndOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPartialFileEndOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendPartialFileEndCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendPartialFileEndCompleted(Me, New SendPartialFileEndCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes two Integers, Length and NthPart. Their meaning is fixed by the server; the proxy
        ''' passes both through unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetPartialFile", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPartialFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer) As WebFile
            ' Length comes before NthPart. Both are Integers, so swapping them in this array would
            ' still compile yet send each value under the other's element name.
            Dim results() As Object = Me.Invoke("GetPartialFile", New Object() {PassId, DirName, WebFileId, Length, NthPart})
            ' A Nothing reply comes back as Nothing.
            Return CType(results(0),WebFile)
        End Function
        
        Public Overloads Sub GetPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer)
            Me.GetPartialFileAsync(PassId, DirName, WebFileId, Length, NthPart, Nothing)
        End Sub
        
        ''' <summary>
        ''' The five values are packed in the same order as in the blocking GetPartialFile.
        ''' </summary>
        Public Overloads Sub GetPartialFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal Length As Integer, ByVal NthPart As Integer, ByVal userState As Object)
            If (Me.GetPartialFileOperationCompleted Is Nothing) Then
                Me.GetPartialFileOperationCompleted = AddressOf Me.OnGetPartialFileOperationCompleted
            End If
            Me.InvokeAsync("GetPartialFile", New Object() {PassId, DirName, WebFileId, Length, NthPart}, Me.GetPartialFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPartialFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPartialFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPartialFileCompleted(Me, New GetPartialFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same PassId and DirName pair as CreateDir and CleanDirContent but returns
        ''' names instead of a flag.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetSubDirectoryNames", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSubDirectoryNames(ByVal PassId As String, ByVal DirName As String) As String()
            ' The reply array is the single element of results.
            Dim results() As Object = Me.Invoke("GetSubDirectoryNames", New Object() {PassId, DirName})
            ' The result is cast straight to a String array, with no copying or checks here.
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub GetSubDirectoryNamesAsync(ByVal PassId As String, ByVal DirName As String)
            Me.GetSubDirectoryNamesAsync(PassId, DirName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The name array arrives through GetSubDirectoryNamesCompleted, inside Results.
        ''' </summary>
        Public Overloads Sub GetSubDirectoryNamesAsync(ByVal PassId As String, ByVal DirName As String, ByVal userState As Object)
            If (Me.GetSubDirectoryNamesOperationCompleted Is Nothing) Then
                Me.GetSubDirectoryNamesOperationCompleted = AddressOf Me.OnGetSubDirectoryNamesOperationCompleted
            End If
            Me.InvokeAsync("GetSubDirectoryNames", New Object() {PassId, DirName}, Me.GetSubDirectoryNamesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSubDirectoryNamesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSubDirectoryNamesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSubDirectoryNamesCompleted(Me, New GetSubDirectoryNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Names its directory argument BaseDirName, not DirName, so the request element is
        ''' BaseDirName too.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetDirectoryTree", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDirectoryTree(ByVal PassId As String, ByVal BaseDirName As String) As String()
            ' Returns a flat String array, the same shape as GetSubDirectoryNames.
            Dim results() As Object = Me.Invoke("GetDirectoryTree", New Object() {PassId, BaseDirName})
            ' BaseDirName is the only argument besides PassId, and it is sent as given.
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub GetDirectoryTreeAsync(ByVal PassId As String, ByVal BaseDirName As String)
            Me.GetDirectoryTreeAsync(PassId, BaseDirName, Nothing)
        End Sub
        
        Public Overloads Sub GetDirectoryTreeAsync(ByVal PassId As String, ByVal BaseDirName As String, ByVal userState As Object)
            If (Me.GetDirectoryTreeOperationCompleted Is Nothing) Then
                Me.GetDirectoryTreeOperationCompleted = AddressOf Me.OnGetDirectoryTreeOperationCompleted
            End If
            Me.InvokeAsync("GetDirectoryTree", New Object() {PassId, BaseDirName}, Me.GetDirectoryTreeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDirectoryTreeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDirectoryTreeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDirectoryTreeCompleted(Me, New GetDirectoryTreeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Pattern is a third string sent unchanged. The proxy does no matching itself.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetWebFileIds", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebFileIds(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String) As WebFileId()
            Dim results() As Object = Me.Invoke("GetWebFileIds", New Object() {PassId, DirName, Pattern})
            ' A Nothing reply stays Nothing, and an empty array stays empty.
            Return CType(results(0),WebFileId())
        End Function
        
        Public Overloads Sub GetWebFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String)
            Me.GetWebFileIdsAsync(PassId, DirName, Pattern, Nothing)
        End Sub
        
        ''' <summary>
        ''' The id array arrives through GetWebFileIdsCompleted rather than as a return value.
        ''' </summary>
        Public Overloads Sub GetWebFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal Pattern As String, ByVal userState As Object)
            If (Me.GetWebFileIdsOperationCompleted Is Nothing) Then
                Me.GetWebFileIdsOperationCompleted = AddressOf Me.OnGetWebFileIdsOperationCompleted
            End If
            Me.InvokeAsync("GetWebFileIds", New Object() {PassId, DirName, Pattern}, Me.GetWebFileIdsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebFileIdsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebFileIdsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebFileIdsCompleted(Me, New GetWebFileIdsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fetches a whole WebFile in one response, where GetPartialFile fetches one part per call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/GetWebFile", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As WebFile
            Dim results() As Object = Me.Invoke("GetWebFile", New Object() {PassId, DirName, WebFileId})
            ' A Nothing reply comes back as Nothing.
            Return CType(results(0),WebFile)
        End Function
        
        Public Overloads Sub GetWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId)
            Me.GetWebFileAsync(PassId, DirName, WebFileId, Nothing)
        End Sub
        
        Public Overloads Sub GetWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal userState As Object)
            If (Me.GetWebFileOperationCompleted Is Nothing) Then
                Me.GetWebFileOperationCompleted = AddressOf Me.OnGetWebFileOperationCompleted
            End If
            Me.InvokeAsync("GetWebFile", New Object() {PassId, DirName, WebFileId}, Me.GetWebFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebFileCompleted(Me, New GetWebFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Boolean reply is the server's answer. A transport or SOAP failure throws from
        ''' Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/CreateDir", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateDir(ByVal PassId As String, ByVal DirName As String) As Boolean
            Dim results() As Object = Me.Invoke("CreateDir", New Object() {PassId, DirName})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CreateDirAsync(ByVal PassId As String, ByVal DirName As String)
            Me.CreateDirAsync(PassId, DirName, Nothing)
        End Sub
        
        Public Overloads Sub CreateDirAsync(ByVal PassId As String, ByVal DirName As String, ByVal userState As Object)
            If (Me.CreateDirOperationCompleted Is Nothing) Then
                Me.CreateDirOperationCompleted = AddressOf Me.OnCreateDirOperationCompleted
            End If
            Me.InvokeAsync("CreateDir", New Object() {PassId, DirName}, Me.CreateDirOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateDirOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateDirCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateDirCompleted(Me, New CreateDirCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Identifies the file by WebFileId within DirName, the same pair GetWebFile takes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/MoveToBackup", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveToBackup(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId) As Boolean
            Dim results() As Object = Me.Invoke("MoveToBackup", New Object() {PassId, DirName, WebFileId})
            ' Unboxes the Boolean reply.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub MoveToBackupAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId)
            Me.MoveToBackupAsync(PassId, DirName, WebFileId, Nothing)
        End Sub
        
        Public Overloads Sub MoveToBackupAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileId As WebFileId, ByVal userState As Object)
            If (Me.MoveToBackupOperationCompleted Is Nothing) Then
                Me.MoveToBackupOperationCompleted = AddressOf Me.OnMoveToBackupOperationCompleted
            End If
            Me.InvokeAsync("MoveToBackup", New Object() {PassId, DirName, WebFileId}, Me.MoveToBackupOperationCompleted, userState)
        End Sub
        
        Private Sub OnMoveToBackupOperationCompleted(ByVal arg As Object)
            If (Not (Me.MoveToBackupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveToBackupCompleted(Me, New MoveToBackupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a whole array of ids and returns an array of ids. The proxy neither compares nor
        ''' filters them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/MatchFileIds", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MatchFileIds(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds() As WebFileId) As WebFileId()
            ' Inside the braces WebFileIds stays one element, the whole array, so the request has
            ' three arguments however many ids it holds. An empty array or Nothing is still sent
            ' as that one argument.
            Dim results() As Object = Me.Invoke("MatchFileIds", New Object() {PassId, DirName, WebFileIds})
            ' The reply array is returned as deserialized, which may differ in length from the one
            ' sent.
            Return CType(results(0),WebFileId())
        End Function
        
        Public Overloads Sub MatchFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds() As WebFileId)
            Me.MatchFileIdsAsync(PassId, DirName, WebFileIds, Nothing)
        End Sub
        
        ''' <summary>
        ''' The three arguments are packed in the same order as in the blocking MatchFileIds.
        ''' </summary>
        Public Overloads Sub MatchFileIdsAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFileIds() As WebFileId, ByVal userState As Object)
            If (Me.MatchFileIdsOperationCompleted Is Nothing) Then
                Me.MatchFileIdsOperationCompleted = AddressOf Me.OnMatchFileIdsOperationCompleted
            End If
            Me.InvokeAsync("MatchFileIds", New Object() {PassId, DirName, WebFileIds}, Me.MatchFileIdsOperationCompleted, userState)
        End Sub
        
        Private Sub OnMatchFileIdsOperationCompleted(ByVal arg As Object)
            If (Not (Me.MatchFileIdsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MatchFileIdsCompleted(Me, New MatchFileIdsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Pairs with GetWebFile, since both move one whole WebFile.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Update.example/SendWebFile", RequestNamespace:="http://Update.example", ResponseNamespace:="http://Update.example", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendWebFile(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile) As Boolean
            ' The file goes out whole in a single message, unlike the partial upload calls above.
            Dim results() As Object = Me.Invoke("SendWebFile", New Object() {PassId, DirName, WebFile})
            ' Unboxes the Boolean reply.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile)
            Me.SendWebFileAsync(PassId, DirName, WebFile, Nothing)
        End Sub
        
        ''' <summary>
        ''' Reports through SendWebFileCompleted. The WebFile object is serialized when the request
        ''' is built.
        ''' </summary>
        Public Overloads Sub SendWebFileAsync(ByVal PassId As String, ByVal DirName As String, ByVal WebFile As WebFile, ByVal userState As Object)
            If (Me.SendWebFileOperationCompleted Is Nothing) Then
                Me.SendWebFileOperationCompleted = AddressOf Me.OnSendWebFileOperationCompleted
            End If
            Me.InvokeAsync("SendWebFile", New Object() {PassId, DirName, WebFile}, Me.SendWebFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendWebFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendWebFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendWebFileCompleted(Me, New SendWebFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with this same userState object. Its completed
        ''' event still fires, with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' HttpWebClientProtocol declares CancelAsync as Protected, so this Shadows wrapper is
            ' what lets callers of the proxy reach it.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL is local purely from the parsed URI. The host text must equal
        ''' localhost ignoring case, and the port must be 1024 or above. The constructor and the Url
        ''' setter both call it.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            ' Nothing returns false here without reaching the Uri constructor.
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string throws UriFormatException here, and so out of the
            ' constructor or the Url setter that called this.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            ' Uri.Port gives the scheme default when the URL names no port, which is 80 for http
            ' and 443 for https. Both are below 1024, so a plain localhost URL with no port counts
            ' as not local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Example: localhost on port 8080 passes both tests, since 8080 is at least 1024
                ' and the host matches, so the result is true. LOCALHOST matches as well, because
                ' the compare ignores case.
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
