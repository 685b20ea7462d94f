' Supplies the account, credentials, display name, service name, help text and start mode that
' ServiceInstaller copies into its installers or exposes.
Imports System.ServiceProcess

Public Interface IServiceInstallerInfo
    ReadOnly Property Account() As ServiceAccount
    ReadOnly Property UserName() As String
    ReadOnly Property PassWord() As String
    ReadOnly Property DisplayName() As String
    ReadOnly Property ServiceName() As String
    ReadOnly Property HelpText() As String
    ReadOnly Property StartType() As ServiceStartMode
End Interface
