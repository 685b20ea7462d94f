Imports cc.NorlaRix.Scheduler
Imports cc.NorlaRix.Backup


Namespace Win.WinService.Scheduler

  Public Class WinService
    Inherits Service

    Public Sub New()
      MyBase.New(New ServiceClass())
    End Sub

    ''' <summary>
    ''' The main entry point for the process
    ''' </summary>
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
      ' Every licence key is set before ServiceBase.Run, so the components are registered before
      ' the service starts hosting the scheduler.
      License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "YOUR-DATA-LICENSE-KEY"
      License.Licenser(Of cc.NorlaRix.Scheduler.Licenser).LicenseKey = "YOUR-SCHEDULER-LICENSE-KEY"
      License.Licenser(Of cc.NorlaRix.Backup.Licenser).LicenseKey = "YOUR-BACKUP-LICENSE-KEY"

      License.Licenser(Of License.Licenser).LicenseKey = "YOUR-LICENSE-KEY"
      Dim ServicesToRun As System.ServiceProcess.ServiceBase()

      ' More than one NT Service may run within the same process. To add
      ' another service to this process, change the following line to
      ' create a second service object.
      ServicesToRun = New System.ServiceProcess.ServiceBase() {New WinService}

      ' Run hands the process to the service control manager and blocks until all listed services
      ' stop.
      System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    Public Shared Sub LogTest()
    End Sub

  End Class

End Namespace
