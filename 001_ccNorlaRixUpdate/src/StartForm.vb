' Lets the user pick a target folder, confirm, and unpack the bundled package there through
' PackCreator, and can also open the bundled EULA PDF. The constructor calls Fill, which sets the
' licenser key. If the "$CreateIndex" argument is present, Fill builds an index file with
' IndexCreator and the form closes once loaded. Otherwise it prefills the folder box with a
' development path or the desktop. Run stays disabled until the confirmation is checked and the
' folder text is non-blank, and the form closes after unpacking.
Imports cc
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.License

Public Class StartForm
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Fill()

    End Sub

    ''' <summary>
    ''' The key is set again here, so a direct call to Fill also has it in place.
    ''' </summary>
    Public Sub Fill()
        Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"

        If cc.NorlaRix.Application.Args.ContainsTerm("$CreateIndex") Then

            CreateIndexFile()
            ' Closed once the form is loaded: a form closed inside its constructor can't be run.
            AddHandler Load, Sub() Close()

        ElseIf cc.NorlaRix.Application.IsDeveloperEnvironment Then

            txDir.Text = "I:\CC\NorlaRix\AI\Dokumente\Install\InstallTest"
        Else
            txDir.Text = DesktopDirectory.LongName


        End If

    End Sub

    Public Function DesktopDirectory() As Dir
        Return New Dir(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
    End Function

    Public Function TempDir() As Dir
        Return New Dir(Environment.GetEnvironmentVariable("Temp"))
    End Function

    Public Sub CreateIndexFile()

        Dim Creator As New IndexCreator
        Creator.CreateIndexFile()


    End Sub

    Private Sub bOpenDir_Click(sender As Object, e As EventArgs) Handles bOpenDir.Click
        Dim FolderBrowserDialog As New FolderBrowserDialog

        ' The dialog opens at the typed path, and cancelling leaves the text unchanged.
        FolderBrowserDialog.SelectedPath = txDir.Text
        If FolderBrowserDialog.ShowDialog() = DialogResult.OK Then
            txDir.Text = FolderBrowserDialog.SelectedPath
        End If
        txDir.Focus()
    End Sub

    Private Sub chConfirm_CheckedChanged(sender As Object, e As EventArgs) Handles chConfirm.CheckedChanged, txDir.TextChanged
        ' Trim > String.Empty is true for any non-blank text, so a whitespace-only path keeps Run
        ' disabled; this also reruns on every txDir edit.
        bRun.Enabled = chConfirm.Checked AndAlso txDir.Text.Trim > String.Empty

        If chConfirm.Checked Then
            chConfirm.ForeColor = Color.Silver
        Else
            chConfirm.ForeColor = SystemColors.Window
        End If

    End Sub

    Private Sub bEula_Click(sender As Object, e As EventArgs) Handles bEula.Click
        [Do].CursorWait()

        ' The PDF is written from the embedded resource into the folder named by the Temp
        ' environment variable, then opened with Run.
        Dim F As File = TempDir.File("EULA_AGB.Pdf")
        F.Binary = My.Resources.EULA_AGB
        [Do].WaitWithEvents(1)
        F.Run()

        [Do].CursorReset()

    End Sub
    Private Sub bRun_Click(sender As Object, e As EventArgs) Handles bRun.Click
        Dim Dir As New Dir(txDir.Text)

        ' Unpacking starts only when Create returns True; otherwise the form stays open with Run
        ' still enabled.
        If Dir.Create(True) Then
            bRun.Enabled = False
            [Do].CursorWait()
            Dim Creator As New PackCreator
            Creator.UnPack(Dir)
            [Do].CursorReset()
            Close()

        End If

    End Sub
End Class
