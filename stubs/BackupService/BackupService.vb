' Stand-in for the backup web service that 008's proxy JALMETO.Backup.NorlaRixJALMETOBackup calls (SOAP
' namespace http://backup.example); the real service can't be had. It is 012's file-exchange service
' (cc.NorlaRix.Remoting.Web.WebService, the same operations and types) published under the backup's
' namespace, with the data and user accounts of an AppId where 012's service keeps them. tools/servers.sh
' serves it with stubs/WebServiceHost on http://127.0.0.1:8012/NorlaRix.JALMETO.Backup.asmx.
Imports System.Web.Services

Namespace BackupService

    <WebService([Namespace]:="http://backup.example")>
    Public Class NorlaRixJALMETOBackup
        Inherits cc.NorlaRix.Remoting.Web.WebService
    End Class

End Namespace
