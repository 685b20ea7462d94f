' Shows a license request panel for the current application and reports back through the
' AfterCloseRequest event when it can be closed. Fill must run first: it takes the licenser, its
' server and the application data from My.Master.Licenser, then fills the texts. The click
' handlers depend on those fields. The download and file buttons raise OK only when a license was
' actually obtained. Otherwise the panel stays open.
Imports cc.NorlaRix
Imports cc.NorlaRix.Execution

Namespace Design
''' <summary>
''' Edit the Request-License
''' </summary>
Friend Class EditRequestLicense
    ''' <summary>
    ''' Set by Fill; the click handlers depend on these three fields, so they must not run before
    ''' Fill.
    ''' </summary>
    Dim LicApplication As Server.ApplicationData
    Dim Licenser As Licenser
    Dim Server As Server
    ''' <summary>
    ''' Set to True at the end of FillLabels. Before Fill it stays False, and the download button
    ''' then raises Cancel instead of fetching a license.
    ''' </summary>
    Private NeedLicense As Boolean

    ''' <summary>
    ''' Fill all datafields
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Fill()
        Licenser = My.Master.Licenser
        Server = Licenser.Server
        Me.LicApplication = Licenser.LicApplication

        'Icon of application
        If LicApplication.Icon IsNot Nothing Then
            ' Uses the application's own icon scaled to 48 pixels, falling back to the built-in
            ' license image when none is set.
            LabelImage.Image = My.Master.GetThumb(LicApplication.Icon, 48)
        Else
            LabelImage.Image = My.Resources.License48
        End If

        Call FillLabels()
    End Sub

    ''' <summary>
    ''' An Ended state is reported as Registered when the licensing data holds a registration. Every
    ''' other state passes through unchanged.
    ''' </summary>
    Private Function GetState() As Server.LicensingStates
        Dim state As Server.LicensingStates = Server.LicensingState
        If state = cc.NorlaRix.License.Server.LicensingStates.Ended Then
            If Server.LicensingData.HasRegistration Then
                state = cc.NorlaRix.License.Server.LicensingStates.Registered
            End If
        End If
        Return state
    End Function

    Private Sub FillLabels()
        lbTitel.Text = Licenser.LicApplication.Name    'Titel
        lbCopyright.Text = LicApplication.CopyRight

        Dim DaysLeft As Int16 = Server.Demo.DaysLeftWithoutLicense

        bOpenFile.Visible = True
        'Falls Demo-Modus bis 14-Tage ohne Lizenz

        Dim DaysActive As Int16 = LicApplication.DaysWithoutLicense - DaysLeft
        If DaysActive < 0 Then DaysActive = 0

        ' The ?1? placeholder in the chosen text is replaced by the days used, and a colon is
        ' appended.
        lbDescription.Text = [To].Language("Ihre Anwendung ist noch nicht lizenziert und wird noch ?1? Tage laufen. Sie können versuchen die Lizenz aus dem Internet zu laden oder kontaktieren Sie uns", _
                                        "L' applicazione è ancora senza licenza e funzionerà per altri ?1? giorni. Potete tentare a scaricarla da Internet o contattateci", _
                                        "Your application is not yet licensed and will work for ?1? days. You may try to download the license from the Internet. Please do not hesitate to contact us").Replace("?1?", DaysActive.ToString) + ":"

        ' The contact label gets a fixed postal text only for Italian; in other languages it keeps
        ' its designer text.
        If cc.NorlaRix.Application.LanguageId = cc.Country.Language.LanguageIds.Italian Then lbContact.Text = "d. Example Person" + ChrW(13) + ChrW(10) + "Via Esempio 1, 00000 Sampletown (Italia)"
        'Testo mostrato come Demo-Simbol
        lbDaysLeft.Text = "Demo: " + [To].Language("?1? Tage von ?2? abgelaufen", "?1? giorni di ?2? passati", "Days left ?1? of ?2?").Replace("?1?", DaysLeft.ToString).Replace("?2?", LicApplication.DaysWithoutLicense.ToString)

        lbOpenFile.Text = [To].Language("Falls Sie die Lizenz als Datei erhalten haben, können sie diese hier einsetzen", _
                                        "Se avete ricevuto la licenza come File, potete inserirla qui", _
                                        "If you got your License as a file you may insert it here") + ""
        bDownLoad.Text = [To].Language("Lizenz aus Internet laden", "Scariacarla da Internet", "Download the License")
        bOpenFile.Text = [To].Language("Lizenz aus Datei einfügen", "Inserire Licenza da file", "Insert License from file")


        NeedLicense = True

    End Sub

    ''' <summary>
    ''' Registrate the Product on the Server
    ''' </summary>
    Private Sub bDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDownLoad.Click
        If NeedLicense = False Then 'Weiter Demo-Modus
            RaiseEvent AfterCloseRequest(Me, New LicenseDialogResultEventArgs(Windows.Forms.DialogResult.Cancel))
        Else
            ' On success the user is told and the host gets OK. On failure only a message is
            ' shown, so the panel remains open for another attempt.
            If Licenser.GetLicense Then ' Bestanden
                Dim str As String = [To].Language("Sie haben gerade eine Lizenz für '?1?' erhalten", "Avete appena ricevuto una nuova licenza per '?1?'", "You got a license for '?1?'")
                str = str.Replace("?1?", Licenser.LicApplication.Name)
                [Do].Msg(str, MsgBoxStyle.Information, Me.ParentForm.Text)
                RaiseEvent AfterCloseRequest(Me, New LicenseDialogResultEventArgs(Windows.Forms.DialogResult.OK))
            Else
                Dim load As Server.LicensingFileData = Server.LicensingData
                Dim Seller As Server.SellerData = load.Seller
                Dim NoLicenseText As String = [To].Language("Es wurde keine Online-Lizenz bereit gestellt" + ChrW(13) + ChrW(10) + ChrW(13) + ChrW(10) + "Bitte kontaktieren Sie uns", _
                                        "Non è presente nessuna licenza in Internet" + ChrW(13) + ChrW(10) + ChrW(13) + ChrW(10) + "Per favore contattateci", _
                                        "There is not license present on the Internet" + ChrW(13) + ChrW(10) + ChrW(13) + ChrW(10) + "Please contact us")
                [Do].Msg(NoLicenseText, MsgBoxStyle.Information, Me.ParentForm.Text)

            End If
        End If
    End Sub

    Private Sub bOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOpenFile.Click
        ' Raises OK only when loading from a file succeeds; a failed or cancelled load leaves the
        ' panel unchanged.
        If Licenser.LoadFromFile Then
            RaiseEvent AfterCloseRequest(Me, New LicenseDialogResultEventArgs(Windows.Forms.DialogResult.OK))
        End If
    End Sub


    ''' <summary>
    ''' Carries the dialog result the host should use when closing: OK after a license was obtained,
    ''' Cancel when none is needed.
    ''' </summary>
    Public Event AfterCloseRequest(ByVal sender As Object, ByVal e As LicenseDialogResultEventArgs)

    Private Sub lbEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbEmail.Click
        Dim Subject As String = [To].Language("Registrierung", "Registrazione", "Registering")
        ' Uses the label's text as the recipient and the application title in the subject, with an
        ' empty body.
        Processes.SendMail(Me.lbEmail.Text, Subject + " " + Me.lbTitel.Text, "")
    End Sub
End Class

End Namespace
