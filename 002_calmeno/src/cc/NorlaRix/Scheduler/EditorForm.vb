Namespace cc.NorlaRix.Scheduler
''' <summary>
''' NorlaRix.Scheduler.Editor.exe: a window with the service panel and the task list of the
''' scheduler in the program's folder, where the service keeps its settings.
''' </summary>
Friend Class EditorForm
    Inherits System.Windows.Forms.Form

    <STAThread()> _
    Shared Sub Main()
        Dim Form As New EditorForm
        Dim Tasks As New TasksEditor
        Dim Service As New cc.NorlaRix.Win.WinService.ServiceEditor

        System.Windows.Forms.Application.EnableVisualStyles()
        Form.Text = "NorlaRix.Scheduler"
        Form.Size = New Size(760, 520)
        Tasks.Dock = DockStyle.Fill
        Service.Dock = DockStyle.Top
        Form.Controls.Add(Tasks)
        Form.Controls.Add(Service)
        Service.Fill("NorlaRix.WinService")
        Tasks.Fill()
        System.Windows.Forms.Application.Run(Form)
    End Sub
End Class
End Namespace
