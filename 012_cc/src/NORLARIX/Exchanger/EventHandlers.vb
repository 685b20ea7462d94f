Namespace NORLARIX.Exchanger

    ''' <summary>
    ''' Completion delegates for the asynchronous exchanger calls; each takes the matching
    ''' CompletedEventArgs class that carries that call's result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub MoveToBackupCompletedEventHandler(ByVal sender As Object, ByVal e As MoveToBackupCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub NotifyCompletedEventHandler(ByVal sender As Object, ByVal e As NotifyCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub RemoveMissingFilesCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveMissingFilesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendPartialFileCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendPartialFileEndCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileEndCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendPartialFileStartCompletedEventHandler(ByVal sender As Object, ByVal e As SendPartialFileStartCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SendWebFileCompletedEventHandler(ByVal sender As Object, ByVal e As SendWebFileCompletedEventArgs)

    ''' <summary>
    ''' SetDebugMode has no typed result class, so its handler takes the plain
    ''' AsyncCompletedEventArgs, which still reports errors and cancellation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>
    Public Delegate Sub SetDebugModeCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
End Namespace
