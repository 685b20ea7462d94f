' Installs a Windows service whose account, credentials, display name, service name and start mode
' all come from the IServiceInstallerInfo passed to the constructor. InitializeComponent builds a
' ServiceProcessInstaller and a ServiceInstaller from that info and adds both to Installers, so
' the info is read once, at construction.
Imports System.Configuration.Install
Imports System.ServiceProcess

<System.ComponentModel.RunInstaller(True)> Public Class ServiceInstaller
    Inherits System.Configuration.Install.Installer

    Private Info As IServiceInstallerInfo

#Region " Component Designer generated code "

    Public Sub New(ByVal ServiceInstallerInfo As IServiceInstallerInfo)
        MyBase.New()
        ' Info must be assigned before InitializeComponent, which reads it; a Nothing argument
        ' makes that call throw NullReferenceException on the first Info access.
        Info = ServiceInstallerInfo
        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

#End Region

#Region "Fields"
    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller
#End Region

#Region "Methods"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller

        '
        ' ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = Info.Account
        Me.ServiceProcessInstaller1.Password = Info.PassWord
        Me.ServiceProcessInstaller1.Username = Info.UserName

        '
        ' ServiceInstaller1
        '
        Me.ServiceInstaller1.DisplayName = Info.DisplayName
        Me.ServiceInstaller1.ServiceName = Info.ServiceName
        Me.ServiceInstaller1.StartType = Info.StartType
        '
        ' ServiceInstall
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub
#End Region

#Region "Props"
    ReadOnly Property HelpText() As String
        Get
            Return Info.HelpText
        End Get
    End Property


#End Region 'Props

End Class
