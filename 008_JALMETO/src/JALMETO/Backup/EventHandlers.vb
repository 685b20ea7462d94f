' Declares the callback delegate types for the asynchronous operations of a web-service client in
' JALMETO.Backup, one for each remote operation, such as backup moves, partial file transfers,
' directory queries and authentication. Each delegate takes the sender and an event-args object.
' Most use an args class specific to their operation, while SetDebugMode and LogOff use plain
' AsyncCompletedEventArgs and so return no result value. Both Namespace blocks add to
' JALMETO.Backup, so the second block can use the short GeneratedCodeAttribute name through the
' Imports here.
Imports System.CodeDom.Compiler
Namespace JALMETO.Backup

    ''' <summary>
    ''' The attribute only tags the delegate as produced by the System.Web.Services tooling and
    ''' changes nothing at run time. The same tag is on every delegate in this file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub MoveToBackupCompletedEventHandler(ByVal sender As Object, ByVal e As MoveToBackupCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub NotifyCompletedEventHandler(ByVal sender As Object, ByVal e As NotifyCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub RemoveMissingFilesCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveMissingFilesCompletedEventArgs)

    ''' <summary>
    ''' SendPartialFileStart, SendPartialFile and SendPartialFileEnd each have their own completion
    ''' delegate. A caller sending a file in pieces therefore gets a separate completed event for
    ''' each step and can start the next call from the handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendPartialFileCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendPartialFileEndCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileEndCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendPartialFileStartCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileStartCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendWebFileCompletedEventHandler(ByVal sender As Object, ByVal e As SendWebFileCompletedEventArgs)

    ''' <summary>
    ''' Uses the base AsyncCompletedEventArgs, so a handler sees only Error, Cancelled and
    ''' UserState. Check Error before assuming the remote call took effect.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SetDebugModeCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
End Namespace


Namespace JALMETO.Backup
    ''' <summary>
    ''' The trailing underscore is the explicit line-continuation form. The attribute still applies
    ''' to the delegate on the next line, just as in the block above.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub HelloCompletedEventHandler(ByVal sender As Object, ByVal e As HelloCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub MatchFileIdsCompletedEventHandler(ByVal sender As Object, ByVal e As MatchFileIdsCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetInfoCompletedEventArgs)

    ''' <summary>
    ''' Like SetDebugMode, LogOff returns nothing, so its handler gets the base
    ''' AsyncCompletedEventArgs rather than a class specific to the operation.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub LogOffCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' MatchFileIdsAndRemove has its own args type, separate from MatchFileIds. A handler written
    ''' for one cannot be attached to the other's completed event.
    ''' </summary>
    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub MatchFileIdsAndRemoveCompletedEventHandler(ByVal sender As Object, ByVal e As MatchFileIdsAndRemoveCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub HelloYouCompletedEventHandler(ByVal sender As Object, ByVal e As HelloYouCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub AuthenticateCompletedEventHandler(ByVal sender As Object, ByVal e As AuthenticateCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub IsAuthenticatedCompletedEventHandler(ByVal sender As Object, ByVal e As IsAuthenticatedCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetLastErrorCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastErrorCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetAppStateCompletedEventHandler(ByVal sender As Object, ByVal e As GetAppStateCompletedEventArgs)

   <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
   Public Delegate Sub GetUserAccountCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserAccountCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CleanDirContentCompletedEventHandler(ByVal sender As Object, ByVal e As CleanDirContentCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetPartialFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetPartialFileCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetSubDirectoryNamesCompletedEventHandler(ByVal sender As Object, ByVal e As GetSubDirectoryNamesCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetDirectoryTreeCompletedEventHandler(ByVal sender As Object, ByVal e As GetDirectoryTreeCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub GetWebFileIdsCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebFileIdsCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub GetWebFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebFileCompletedEventArgs)

    <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CreateDirCompletedEventHandler(ByVal sender As Object, ByVal e As CreateDirCompletedEventArgs)

     <GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub DeleteFilesCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteFilesCompletedEventArgs)
End Namespace
