' Declares the handler signatures for the completed events of asynchronous web service calls.
' Trace, SetDebugMode and LogOff handlers get only the base AsyncCompletedEventArgs, while each
' other delegate names its own arguments type. A method attached with AddressOf may take the named
' type or, through relaxed delegate conversion, a base type of it.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Web.Services

Namespace cc.NorlaRix.Remoting.JALMETO.Update
    ''' <summary>
    ''' Gets the base arguments only, so a handler sees Error, Cancelled and UserState but has no
    ''' Result to read.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub TraceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Like the Trace handler, a handler of this delegate can report only success, failure or
    ''' cancellation.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub SetDebugModeCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' These delegates share names with those in NORLARIX.Exchanger (EventHandlers.vb), but they are separate
    ''' types. A delegate instance of one type cannot be stored in an event of the other. To serve
    ''' both, attach the method with AddressOf to each.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub HelloCompletedEventHandler(ByVal sender As Object, ByVal e As HelloCompletedEventArgs)

    ''' <summary>
    ''' Shares its signature with the Trace and SetDebugMode delegates, yet is a separate type, so
    ''' one delegate instance cannot be stored as another.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub LogOffCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' A handler written for GetInfoCompletedEventArgs or a base such as AsyncCompletedEventArgs
    ''' attaches. One written for an unrelated arguments type will not compile against this
    ''' delegate.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetInfoCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub HelloYouCompletedEventHandler(ByVal sender As Object, ByVal e As HelloYouCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub AuthenticateCompletedEventHandler(ByVal sender As Object, ByVal e As AuthenticateCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub IsAuthenticatedCompletedEventHandler(ByVal sender As Object, ByVal e As IsAuthenticatedCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetLastErrorCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastErrorCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetUserAccountCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserAccountCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub CleanDirContentCompletedEventHandler(ByVal sender As Object, ByVal e As CleanDirContentCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub MatchFileIdsCompletedEventHandler(ByVal sender As Object, ByVal e As MatchFileIdsCompletedEventArgs)

    ''' <summary>
    ''' Each SendPartialFile delegate names its own arguments type, so one method can serve all
    ''' three only if its parameter is a shared base type such as AsyncCompletedEventArgs.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub SendPartialFileStartCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileStartCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub SendPartialFileCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub SendPartialFileEndCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileEndCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetPartialFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetPartialFileCompletedEventArgs)

    ''' <summary>
    ''' Handlers of this and the directory tree delegate receive different arguments types even
    ''' though the pattern is the same.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetSubDirectoryNamesCompletedEventHandler(ByVal sender As Object, ByVal e As GetSubDirectoryNamesCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetDirectoryTreeCompletedEventHandler(ByVal sender As Object, ByVal e As GetDirectoryTreeCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetWebFileIdsCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebFileIdsCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetWebFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebFileCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub CreateDirCompletedEventHandler(ByVal sender As Object, ByVal e As CreateDirCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub MoveToBackupCompletedEventHandler(ByVal sender As Object, ByVal e As MoveToBackupCompletedEventArgs)

    ''' <summary>
    ''' A multicast instance calls its handlers in the order they were added, all with the same e.
    ''' An exception in one handler stops the handlers after it.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub SendWebFileCompletedEventHandler(ByVal sender As Object, ByVal e As SendWebFileCompletedEventArgs)

End Namespace
