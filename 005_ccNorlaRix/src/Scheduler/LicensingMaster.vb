Namespace Scheduler
Partial Public Class LicensingMaster
    ''' <summary>
    ''' The scheduler's application for the licence server: its domain and id, which name the
    ''' licence files, its name and the days it may run without a licence.
    ''' </summary>
    Private Sub InitApplication()
        Application.Domain = "NorlaRix"
        Application.Id = "Scheduler"
        Application.Name = "NorlaRix Scheduler"
        Application.DaysWithoutLicense = 30
    End Sub
End Class
End Namespace
