' Shows an application's registration and demo status inside a user control and lets the user
' start registration. Fill must be called first: it takes the licenser, its server and the
' application data from My.Master, shows the application icon, and then calls FillLabels.
' FillLabels picks one of two sets of texts depending on NeedToRegister and puts the day counts
' and the application name into the ?1? and ?2? placeholders. The register button hides the parent
' form, runs the licenser's registration wizard and passes the wizard's DialogResult on through
' AfterCloseRequest.
Imports System.Windows.Forms
Namespace Design
Friend Class EditRequestRegistration
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' These three fields stay unset until Fill runs, and FillLabels and bRegister_Click read them,
    ''' so Fill must be called before either.
    ''' </summary>
    Dim LicApplication As Server.ApplicationData
    Dim Licenser As Licenser
    Dim Server As Server
    Public Sub Fill()
        Me.Licenser = My.Master.Licenser
        Me.Server = Licenser.Server
        LicApplication = Licenser.LicApplication
        ' Without an application icon, the built-in 48-pixel license image is shown, the same size
        ' as the thumbnail.
        If LicApplication.Icon IsNot Nothing Then
            Me.LabelImage.Image = My.Master.GetThumb(LicApplication.Icon, 48)
        Else
            Me.LabelImage.Image = My.Resources.License48
        End If
        FillLabels()
    End Sub
    Private Sub FillLabels()
        lbTitel.Text = Licenser.LicApplication.Name
        lbCopyright.Text = Me.LicApplication.CopyRight
        ' DaysLeft is read before the branch but is only used in the unregistered-demo texts.
        Dim DaysLeft As Short = Server.Demo.DaysLeftWithoutLicense
        Dim Text, German, Italian, English As String
        ' Applications that need registration explain how to register, and the others show the
        ' demo countdown.
        If Me.LicApplication.NeedToRegister Then
            German = "Die Anwendung muss registriert werden. Nach der Registrierung läuft sie für ?1? Tage ab Installationsdatum als Demo-Version"
            Italian = "L' applicazione deve essere registrata. Dopo la registrazione funzionerà per ?1? giorni dall' installazione come versione Demo"
            English = "The application needs to be registered. After the registration it will run for ?1? days after installation as a Demo"
            Text = [To].Language(German, Italian, English)
            ' If DaysWithoutLicense is 30, the English text reads "...it will run for 30 days
            ' after installation as a Demo".
            Text = Text.Replace("?1?", Me.LicApplication.DaysWithoutLicense.ToString)
            lbDescription.Text = Text & ""
            German = "Sie können die Registrierung online vornehmen oder als Datei an Ihren Verkäufer schicken"
            Italian = "Potete eseguire la registrazione online oppure mandarla al Vostro venditore come file"
            English = "You may register it online or send the registration file to your vendor"
            Text = [To].Language(German, Italian, English)
            ' The colon makes this label a lead-in to the register button.
            lbRegisterNow.Text = Text & ":"
        Else
            German = "Die Anwendung ist nicht lizenziert und läuft für ?1? Tage ab Installation als Demo Version. Um eine Lizenz zu erhalten muss ?2? erst registriert werden"
            Italian = "Senza licenza l' applicazione funzionerà per ?1? giorni dall' installazione come versione Demo. Per ottenere una licenza bisogna prima registrare ?2?"
            English = "Your application is not licensed and will run as a Demo for ?1? days after installation. To keep a license you need first to register the ?2?"
            Text = [To].Language(German, Italian, English)
            Text = Text.Replace("?1?", Me.LicApplication.DaysWithoutLicense.ToString)
            Text = Text.Replace("?2?", Me.LicApplication.Name)
            lbDescription.Text = Text

            German = "?1? Tage von ?2? abgelaufen"
            Italian = "?1? giorni di ?2? passati"
            English = "Days left ?1? of ?2?"
            Text = [To].Language(German, Italian, English)
            ' With DaysLeft 12 and DaysWithoutLicense 30, the English text becomes "Days left 12
            ' of 30".
            Text = Text.Replace("?1?", DaysLeft.ToString)
            Text = Text.Replace("?2?", Me.LicApplication.DaysWithoutLicense.ToString)
            lbRegisterNow.Text = Text
        End If
        ' The button caption and the license info below are set in both branches.
        bRegister.Text = [To].Language("Jetzt registrieren", "Registra addesso", "Register now")

        German = "Falls sie die Registrierung vornehmen und eine Lizenz erwerben, können sie diese online laden und somit das Programm frei schalten"
        Italian = "Se dopo la registrazione acquistate una licenza, potete caricarla online per sbloccare il programma"
        English = "If you register and purchase a License, you can download it within your application to unlock the program"
        lbLicenseInfo.Text = [To].Language(German, Italian, English)
    End Sub
    Private Sub bRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRegister.Click

        ' ParentForm is Nothing when the control is not placed on a form, so the hide is skipped
        ' then.
        If Me.ParentForm IsNot Nothing Then Me.ParentForm.Hide()          ' hides the DemoLicense dialog


        Dim DResult As Windows.Forms.DialogResult = Licenser.ShowRegistrationWizard()
        RaiseEvent AfterCloseRequest(Me, New LicenseDialogResultEventArgs(DResult))

    End Sub
    ''' <summary>
    ''' Hosts handle this event to act on the wizard's DialogResult after the parent form has been
    ''' hidden.
    ''' </summary>
    Public Event AfterCloseRequest(ByVal sender As Object, ByVal e As LicenseDialogResultEventArgs)
End Class
End Namespace
