' Defines the data carried by calls to an update web service and the objects handed back when its
' asynchronous calls finish. WSInfo, WebFile and WebFileId are property bags that XmlSerializer
' maps to XML elements in the namespace given by their XmlType attributes. WebFile nests a
' WebFileId. Both derive from the abstract MarshalByRefObject declared in this namespace, whose
' XmlInclude attributes let the serializer accept either type where that base is expected. Each
' completion class keeps the finished call's results array and exposes element 0 through Result.
' Result rethrows a stored error or cancellation first, so callers check Error and Cancelled
' before reading it.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cc.NorlaRix.Remoting.JALMETO.Update
    
    ''' <summary>
    ''' WSInfo is a flat record of account and directory status. XmlSerializer needs its implicit
    ''' public parameterless constructor and its public read-write properties. Removing a setter, or
    ''' adding only constructors that take parameters, would stop instances from being deserialized.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://Update.jalmeto.it")>  _
    Public Class WSInfo
        Inherits Object
        
        ''' <summary>
        ''' Backing store for User. It stays Nothing when the User element is missing from the XML,
        ''' because the serializer never calls the setter in that case.
        ''' </summary>
        Private userField As String
        
        Private domainField As String
        
        ''' <summary>
        ''' Boolean fields default to False, so a flag missing from the response reads the same as
        ''' an explicit False.
        ''' </summary>
        Private isAuthenticatedField As Boolean
        
        Private dirExistsField As Boolean
        
        Private dirAccessField As Boolean
        
        ''' <summary>
        ''' BaseDir is kept as the text received. Nothing here checks that it is a well-formed or
        ''' existing path.
        ''' </summary>
        Private baseDirField As String
        
        ''' <summary>
        ''' XmlSerializer ignores private fields, so only the property name URL decides the element
        ''' name. Renaming this field leaves the XML format unchanged.
        ''' </summary>
        Private uRLField As String
        
        '''<remarks/>
        Public Property User() As String
            Get
                Return Me.userField
            End Get
            Set
                ' value is the implicit setter parameter. The serializer calls this setter once
                ' for each matching child element it reads.
                Me.userField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Domain() As String
            Get
                Return Me.domainField
            End Get
            Set
                Me.domainField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsAuthenticated() As Boolean
            Get
                Return Me.isAuthenticatedField
            End Get
            Set
                Me.isAuthenticatedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DirExists() As Boolean
            Get
                ' DirExists and DirAccess are independent flags. Nothing in this class stops
                ' DirAccess being True while DirExists is False, so a reader has to test both.
                Return Me.dirExistsField
            End Get
            Set
                Me.dirExistsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DirAccess() As Boolean
            Get
                Return Me.dirAccessField
            End Get
            Set
                Me.dirAccessField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property BaseDir() As String
            Get
                Return Me.baseDirField
            End Get
            Set
                Me.baseDirField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://Update.jalmeto.it"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WebFile)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WebFileId))>  _
    Public MustInherit Class MarshalByRefObject
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://Update.jalmeto.it")>  _
    Public Class WebFile
        Inherits MarshalByRefObject
        
        ''' <summary>
        ''' Raw file bytes. The array reference is stored and returned as is, so changing its
        ''' elements after assignment changes what this WebFile later serializes.
        ''' </summary>
        Private contentField() As Byte
        
        ''' <summary>
        ''' Err travels alongside Content, and this class sets no rule linking them. A WebFile may
        ''' carry both, either or neither.
        ''' </summary>
        Private errField As String
        
        ''' <summary>
        ''' Nested WebFileId, written as a child element. Nothing leaves that element out of the
        ''' XML.
        ''' </summary>
        Private idField As WebFileId
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property Content() As Byte()
            Get
                ' With DataType base64Binary the serializer writes Content as base64 text, four
                ' characters for every three bytes. A 3000-byte array becomes 4000 characters, and
                ' a 10-byte array becomes 16 characters because the last group is padded.
                Return Me.contentField
            End Get
            Set
                ' Assigning Nothing makes the serializer omit the element, and reading that XML
                ' back leaves Content as Nothing rather than an empty array.
                Me.contentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Err() As String
            Get
                Return Me.errField
            End Get
            Set
                Me.errField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Id() As WebFileId
            Get
                ' Returns the stored WebFileId instance itself. Edits made through the returned
                ' object are therefore seen by this WebFile.
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://Update.jalmeto.it")>  _
    Public Class WebFileId
        Inherits MarshalByRefObject
        
        ''' <summary>
        ''' Textual identifier of the file. Nothing here enforces its format or uniqueness.
        ''' </summary>
        Private idField As String
        
        ''' <summary>
        ''' Length is a 32-bit Integer, so sizes above 2,147,483,647 cannot be held. An out-of-range
        ''' value in the XML makes deserialization throw instead of wrapping.
        ''' </summary>
        Private lengthField As Integer
        
        ''' <summary>
        ''' When the Time element is missing, this keeps the Date default, Date.MinValue, which a
        ''' caller can mistake for a real timestamp.
        ''' </summary>
        Private timeField As Date
        
        '''<remarks/>
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Length() As Integer
            Get
                Return Me.lengthField
            End Get
            Set
                Me.lengthField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Time() As Date
            Get
                Return Me.timeField
            End Get
            Set
                Me.timeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloYouCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Values returned by the finished call. Result reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend restricts construction to this assembly, so code in other assemblies can only
        ''' receive instances, not create them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error, cancel flag and caller token, and exposes them as
            ' Error, Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            ' Me is needed because the parameter shares the field's name. Without it the parameter
            ' would be assigned to itself and the field would stay Nothing.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' Error is set. Otherwise it throws InvalidOperationException when Cancelled is
                ' True. Result therefore yields a value only for a call that ended normally.
                Me.RaiseExceptionIfNecessary
                ' If results is Nothing or empty, this line throws before any conversion. A
                ' Nothing element converts to a Nothing String.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLastErrorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same shape as the HelloYou results, but filled by a separate call whose reply is read as
        ''' text.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off the String conversion goes through the VB runtime. A
                ' number in element 0, such as 42, comes back as the text "42" rather than raising
                ' InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CleanDirContentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the directory clean-up call. Only the Boolean in element 0 is surfaced.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The Boolean conversion follows VB rules, so a Nothing element gives False. A
                ' missing value therefore cannot be told apart from a reported False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendPartialFileStartCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Called with the raw reply array and the base-class status values in the same order as
        ''' the other completion classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' The Integer conversion turns Nothing into 0. A Double is rounded to even before
                ' narrowing, so 2.5 becomes 2 and 3.5 becomes 4.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendPartialFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Result for the middle step of the partial-file sequence. It gets the same
                ' Boolean conversion, so Nothing reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendPartialFileEndCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Result for the final step of the partial-file sequence. An error raised by that
                ' call surfaces here as a TargetInvocationException, not as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSubDirectoryNamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the reply to the subdirectory query, whose first element is expected to be a
        ''' String array.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Casting to String() is a reference conversion, so the array built from the reply
                ' is returned, not a copy. An element of any other array type throws
                ' InvalidCastException.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDirectoryTreeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same storage as the subdirectory results, used for the directory-tree query.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' The tree arrives as a flat String array. This class adds no ordering or nesting
                ' of its own.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWebFileIdsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply storage for the file-id listing. Element 0 holds WebFileId objects built by the
        ''' serializer.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WebFileId()
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element gives a Nothing array rather than an empty one, so a For Each
                ' over Result needs a Nothing check first.
                Return CType(Me.results(0),WebFileId())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateDirCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the directory-creation reply for Result to read later.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Boolean result of directory creation. A Nothing element reads as False here as
                ' well.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MoveToBackupCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Boolean result of the backup move, converted with the same VB rules as the other
                ' Boolean results.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MatchFileIdsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WebFileId()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the WebFileId array produced for the matching call. Entries are the
                ' deserialized objects themselves, so changing one changes it for every holder of
                ' this array.
                Return CType(Me.results(0),WebFileId())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendWebFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Boolean result of sending a whole WebFile. Errors surface as exceptions through
                ' RaiseExceptionIfNecessary, not as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Partial lets other declarations of HelloCompletedEventArgs add members. This class is
        ''' distinct from HelloYouCompletedEventArgs, although the two expose the same String
        ''' Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads element 0 as String, with the same Nothing and conversion behaviour as the
                ' other String results.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AuthenticateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Boolean outcome of the authentication call. A Nothing element reads as False,
                ' the same value as a refused login.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetUserAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Account text reported by the service, returned as deserialized, with no parsing
                ' into user and domain parts here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class IsAuthenticatedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' This remote check is separate from the IsAuthenticated flag inside WSInfo. This
                ' code does not keep the two values in step.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WSInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the WSInfo the serializer built. Any elements the reply lacked leave
                ' their fields at the defaults Nothing or False.
                Return CType(Me.results(0),WSInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetPartialFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WebFile
            Get
                Me.RaiseExceptionIfNecessary
                ' Result is a WebFile whose Content and Err are independent. A call that ended
                ' without Error can still carry text in Err.
                Return CType(Me.results(0),WebFile)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetWebFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WebFile
            Get
                Me.RaiseExceptionIfNecessary
                ' Same WebFile cast as the partial read. A Nothing element gives a Nothing
                ' WebFile, so Content must not be read without a check.
                Return CType(Me.results(0),WebFile)
            End Get
        End Property
    End Class

End Namespace
