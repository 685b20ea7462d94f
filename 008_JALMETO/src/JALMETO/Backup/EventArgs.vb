' Carries the outcome of asynchronous web service calls to the handlers of each call's completed
' event. Each class passes the error, the cancel flag and the caller's user state to
' AsyncCompletedEventArgs, and keeps the raw results array for itself. Its Result property first
' lets the base class check the outcome, then casts the first array element to the type that call
' returns. The classes keep no other state and differ only in that return type. A handler should
' therefore check Error and Cancelled before it reads Result, or be ready to catch what the base
' class throws.
Imports cc.NorlaRix.Remoting.JALMETO.Update
Imports System.CodeDom.Compiler
Imports System.ComponentModel

Namespace JALMETO.Backup
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloCompletedEventArgs
            Inherits AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the array exactly as the constructor got it. Only element 0 is ever read, so later
        ''' elements are ignored. A Nothing array makes Result throw NullReferenceException, and an
        ''' empty one makes it throw IndexOutOfRangeException.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend scope means only code in this assembly can build these arguments. The last three
        ''' parameters go straight to AsyncCompletedEventArgs, which exposes them as Error,
        ''' Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Arrays are reference types, so this keeps the caller's array itself, and later
            ' writes to that array show through Result.
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' If Error is set, this throws a TargetInvocationException that wraps it.
                ' Otherwise, if Cancelled is True, it throws InvalidOperationException. The cast
                ' below runs only when neither applies.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to String returns Nothing when element 0 is Nothing, and turns
                ' other primitive values into text, for example an Integer 42 becomes "42".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class NotifyCompletedEventArgs
            Inherits AsyncCompletedEventArgs

        ''' <summary>
        ''' Same single-element layout as in HelloCompletedEventArgs, here read as a Boolean.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Nothing is read as False, so a handler cannot tell a missing value from a False reply.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean

            Get
                Me.RaiseExceptionIfNecessary
                ' Converting Nothing to Boolean yields False. A String element such as "True" is
                ' parsed, and text that is not a Boolean throws InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class


    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class GetInfoCompletedEventArgs
            Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Unlike the primitive results, this cast performs no value conversion.
        ''' </summary>
        Public ReadOnly Property Result() As WSInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast succeeds only when element 0 already holds a WSInfo or Nothing. Any
                ' other object throws InvalidCastException here rather than when the call
                ' completed.
                Return CType(Me.results(0),WSInfo)
            End Get
        End Property
    End Class


    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloYouCompletedEventArgs
            Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Nothing is cached: each read of Result repeats the outcome check and the cast, so
        ''' reading it twice after a failure throws twice.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class


    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class AuthenticateCompletedEventArgs
            Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' A failed or cancelled call throws instead of returning False.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' False here may come from a False reply or from an element 0 of Nothing, because
                ' the conversion maps Nothing to False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class IsAuthenticatedCompletedEventArgs
            Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' A handler that treats any failure as not authenticated has to catch both
        ''' TargetInvocationException and InvalidOperationException around this read.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
 DebuggerStepThroughAttribute(),  _
 DesignerCategoryAttribute("code")>  _
Partial Public Class GetAppStateCompletedEventArgs
    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' Although it is indented at namespace level, this class still lies inside JALMETO.Backup,
    ''' because the namespace block closes only at the end of the file.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' A non-String element is converted to text rather than rejected, so a numeric reply
            ' still yields a String.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class


   <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
    DebuggerStepThroughAttribute(),  _
    DesignerCategoryAttribute("code")>  _
   Partial Public Class GetUserAccountCompletedEventArgs
       Inherits AsyncCompletedEventArgs

       Private results() As Object

       Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
           MyBase.New(exception, cancelled, userState)
           Me.results = results
       End Sub

       ''' <summary>
       ''' Returns Nothing, not an empty string, when element 0 is Nothing.
       ''' </summary>
       Public ReadOnly Property Result() As String

           Get
               Me.RaiseExceptionIfNecessary
               Return CType(Me.results(0),String)
           End Get
       End Property
   End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
    DebuggerStepThroughAttribute(),  _
    DesignerCategoryAttribute("code")>  _
       Partial Public Class GetLastErrorCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading this after a failed call does not return text. The exception from
        ''' RaiseExceptionIfNecessary comes first, and its InnerException holds the actual error.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

   <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
       Partial Public Class CleanDirContentCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same conversion as NotifyCompletedEventArgs.Result. For a numeric element any nonzero
        ''' value becomes True, for example 2 gives True and 0 gives False.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

   <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
       Partial Public Class SendPartialFileStartCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' One of two Integer results among these classes.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting Nothing to Integer yields 0. A Double element is rounded half to
                ' even, so 2.5 becomes 2 and 3.5 becomes 4, and a value outside the Integer range
                ' throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
       Partial Public Class SendPartialFileCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' A Boolean whose False also covers an element 0 of Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class SendPartialFileEndCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same pattern as SendPartialFileCompletedEventArgs, with its own arguments type so each
        ''' call's handlers stay distinct.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean

            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class GetPartialFileCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Returns the very object stored in element 0, so a caller that changes it also changes
        ''' what later reads of Result see.
        ''' </summary>
        Public ReadOnly Property Result() As WebFile
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WebFile)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class GetSubDirectoryNamesCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The cast does not convert item by item.
        ''' </summary>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must already be a String array or Nothing. An Object array that merely
                ' holds strings throws InvalidCastException, because array covariance only allows
                ' the opposite direction.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class

     <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class GetDirectoryTreeCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same String array rule as GetSubDirectoryNamesCompletedEventArgs: no per-item conversion
        ''' and no empty array in place of Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
     <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class GetWebFileIdsCompletedEventArgs
         Inherits AsyncCompletedEventArgs

         Private results() As Object

         Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
             MyBase.New(exception, cancelled, userState)
             Me.results = results
         End Sub

         ''' <summary>
         ''' The returned array is the same instance stored in results.
         ''' </summary>
         Public ReadOnly Property Result() As WebFileId()
             Get
                 Me.RaiseExceptionIfNecessary
                 ' Changing its items changes what later reads of Result on this object return.
                 Return CType(Me.results(0),WebFileId())
             End Get
         End Property
     End Class

     <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
    Partial Public Class GetWebFileCompletedEventArgs
         Inherits AsyncCompletedEventArgs

         Private results() As Object

         Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
             MyBase.New(exception, cancelled, userState)
             Me.results = results
         End Sub

         ''' <summary>
         ''' Same single-object cast as GetPartialFileCompletedEventArgs.Result, with no copy of
         ''' element 0.
         ''' </summary>
         Public ReadOnly Property Result() As WebFile
             Get
                 Me.RaiseExceptionIfNecessary
                 Return CType(Me.results(0),WebFile)
             End Get
         End Property
     End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
       Partial Public Class CreateDirCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Nothing in element 0 reads as False, like every Boolean result here.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
      Partial Public Class MoveToBackupCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' A Boolean outcome for the move. A cancelled call throws InvalidOperationException rather
        ''' than returning False.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class


     <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
     Partial Public Class MatchFileIdsCompletedEventArgs
         Inherits AsyncCompletedEventArgs

         Private results() As Object

         Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
             MyBase.New(exception, cancelled, userState)
             Me.results = results
         End Sub

         ''' <summary>
         ''' An element 0 of Nothing gives Nothing, not an empty array, so a caller that loops over
         ''' the result needs a Nothing check.
         ''' </summary>
         Public ReadOnly Property Result() As WebFileId()
             Get
                 Me.RaiseExceptionIfNecessary
                 Return CType(Me.results(0),WebFileId())
             End Get
         End Property
     End Class

      <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
       Partial Public Class RemoveMissingFilesCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same Integer conversion as SendPartialFileStartCompletedEventArgs.Result, so Nothing
        ''' gives 0.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

   <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
   Partial Public Class DeleteFilesCompletedEventArgs
       Inherits AsyncCompletedEventArgs

       Private results() As Object

       Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
           MyBase.New(exception, cancelled, userState)
           Me.results = results
       End Sub

       ''' <summary>
       ''' Element 0 must convert to Boolean: a String like "yes" throws InvalidCastException when
       ''' Result is read.
       ''' </summary>
       Public ReadOnly Property Result() As Boolean
           Get
               Me.RaiseExceptionIfNecessary
               Return CType(Me.results(0),Boolean)
           End Get
       End Property
   End Class

  <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
        Partial Public Class MatchFileIdsAndRemoveCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Hands back the stored array itself, so its items can be changed through it.
        ''' </summary>
        Public ReadOnly Property Result() As WebFileId()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WebFileId())
            End Get
        End Property
    End Class

   <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     DebuggerStepThroughAttribute(),  _
     DesignerCategoryAttribute("code")>  _
        Partial Public Class SendWebFileCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Closes the set of arguments classes with the same Boolean pattern, with no state beyond
        ''' the results array.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

End Namespace
