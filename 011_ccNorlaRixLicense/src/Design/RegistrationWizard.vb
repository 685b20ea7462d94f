' Drives a multi-page registration wizard that collects the customer's country, language, user
' type, address, contact and tax data, then uploads it, saves it to disk or attaches it to an
' email. Fill must run first: it builds the shared "Step x of y" strings and the registry key,
' then fills page 1. Each later page is filled lazily by the page-changing handler, which first
' validates the page being left (only when moving forward) and writes that page's values to the
' registry. Per-page flags keep every page's labels from being refilled. Data imported from a
' registration file sets IsFromFile, which stops the registry defaults from overwriting it.
Namespace Design

Public Class RegistrationWizard

    ''' <summary>
    ''' Registry key under which every wizard answer is stored and from which defaults are read back
    ''' on the next run.
    ''' </summary>
    Private Path As String
    ''' <summary>
    ''' Set only by Fill; InitPage1 does nothing until it is true, so page 1 stays empty if Fill was
    ''' never called.
    ''' </summary>
    Private IsFilled As Boolean
    ''' <summary>
    ''' Localized "click Next" hint, built once on page 1 and reused as the footer label of pages 1
    ''' to 5.
    ''' </summary>
    Private NextText As String
    ''' <summary>
    ''' Prefix and separator of the page description, e.g. "Step " and " of ", joined by StepDes.
    ''' </summary>
    Private StepText As String
    Private StepText2 As String
    ''' <summary>
    ''' Each PageNDone flag guards one InitPageN so its one-time setup runs only on the first visit.
    ''' </summary>
    Private Page1Done As Boolean
    ''' <summary>
    ''' True once OpenFromFile has filled the controls; the InitPage methods then skip loading
    ''' registry values so the imported data survives.
    ''' </summary>
    Private IsFromFile As Boolean

    Private Page2Done As Boolean
    Private Page3Done As Boolean
    Private Page4Done As Boolean
    Private Page5Done As Boolean
    Private Page6Done As Boolean

    ''' <summary>
    ''' Must run before page 1 is shown, because it sets the step strings, the registry key and the
    ''' flag that InitPage1 checks.
    ''' </summary>
    Public Sub Fill()
        StepText = [To].Language("Schritt", "Passo", "Step") & " "
        StepText2 = " " & [To].Language("von", "di", "of") & " "
        Path = "Software\NorlaRix\JALMETO.Registration"
        IsFilled = True
        InitPage1()
    End Sub

    ''' <summary>
    ''' Proceeds only after Fill and only once; a later Back move onto page 1 returns here at once.
    ''' </summary>
    Private Sub InitPage1()
        If IsFilled AndAlso Not Page1Done Then
        Else
            Return
        End If

        lb1Welcome.Text = [To].Language("Willkommen beim Assistenten für die Registrierung", _
                                   "Benvenuti all'assistente per la Registrazione", _
                                   "Welcome to the Registration Wizard of the " & My.Master.Licenser.Application.Name)

        lb1Body.Text = [To].Language("Dieser Assistent führt Sie in einfachen Schritten durch den Registrierungsvorgang", _
                                   "Questo assistente Vi accompagnerà in passi seplici durante il processo di Registrazione", _
                                   "This wizard will guide you step by step through the easy Registration Process")

        lb1OpenText.Text = [To].Language("Falls Sie bereits eine Registrierungsdatei im Betrieb haben, können Sie diese hier importieren", _
                                   "Se avete già un file di Registrazione in ditta, lo potete importare qui", _
                                   "If you already have a registration file in firm, you may import it here") & ":"

        bOpen.Text = [To].Language("Öffne eine Registrierungsdatei", _
                                   "Apri un file di Registrazione", _
                                   "Open a Registration file")

        NextText = [To].Language("Um fortzufahren, bitte auf 'Weiter' klicken", _
                               "Per continuare cliccate su 'Avanti'", _
                               "To continue, click 'Next'")
        lb1Next.Text = NextText

        ' The wizard buttons are relabeled only here, so all pages share these captions.
        Wizard1.BackButtonText = [To].Language("< Zurück", "< Indietro", "< Back")
        Wizard1.NextButtonText = [To].Language("Weiter >", "Avanti >", "Next >")
        Wizard1.CancelButtonText = [To].Language("Abbrechen", "Annulla", "Cancel")
        Wizard1.FinishButtonText = [To].Language("Fertigstellen", "Terminare", "Finish")

        Page1Done = True

    End Sub

    ''' <summary>
    ''' Counts every wizard page except the welcome page; with six pages, StepDes(2) gives "Step 2
    ''' of 5".
    ''' </summary>
    Private Function StepDes(ByVal Page As Integer) As String
        Return StepText & Page & StepText2 & Wizard1.WizardPages.Count - 1
    End Function

    ''' <summary>
    ''' The first visit looks for a registration file before the country defaults are applied, so a
    ''' file found here wins over the registry.
    ''' </summary>
    Private Sub InitPage2()
        If Page2Done Then
            Return
        End If

        ' The file search runs only when nothing was imported yet and no name was saved by an
        ' earlier run; an empty "Name1" is taken as a first run.
        If Not IsFromFile AndAlso Registry.Get(Path, "Name1", "") = "" Then
            [Do].CursorWait()
            CheckForFile()
            [Do].CursorReset()
        End If

        WizardPage2.PageTitle = [To].Language("Land auswählen", "Selezione Paese", "Select Country")
        WizardPage2.PageDescription = StepDes(1)

        lb2Title.Text = [To].Language("Bitte wählen sie ihr Land aus", "Per favore selezionate il Vs. Paese", "Please select your Country")
        ' For Italian users the Germany and Italy boxes swap places, so Italy takes the slot
        ' Germany had; the flag keeps this swap from being repeated.
        If Application.LanguageId = Country.Language.LanguageIds.Italian Then
            Dim tmpLocation As Point = chDE.Location
            chDE.Location = chIT.Location
            chIT.Location = tmpLocation
        End If
        chDE.Text = [To].Language("Deutschland", "Germania", "Germany")
        chAT.Text = [To].Language("Österreich", "Austria", "Austria")
        chIT.Text = [To].Language("Italien", "Italia", "Italy")
        chOtherCountry.Text = [To].Language("Anderes Land", "Altro paese", "Other country")
        tx2OtherCountry.WatermarkText = [To].Language("Name des Staates", "Nome dello stato", "Name of the country")
        If Not IsFromFile Then
            ' Defaults to the application's language code, so a code other than IT, DE or AT
            ' leaves every country box unchecked and Validate will ask for one.
            SetCountry(Registry.Get(Path, "Country", Application.LanguageISO), Registry.Get(Path, "CountryText", ""))
        End If

        lb2Next.Text = NextText
        Page2Done = True
    End Sub
    ''' <summary>
    ''' Unknown codes fall through the Select and leave the boxes as they are; OtherText fills the
    ''' free-text field only for "Other".
    ''' </summary>
    Private Sub SetCountry(ByVal Country As String, ByVal OtherText As String)
        Select Case Country
            Case "IT"
                chIT.Checked = True
            Case "DE"
                chDE.Checked = True
            Case "AT"
                chAT.Checked = True
            Case "Other"
                chOtherCountry.Checked = True
                tx2OtherCountry.Text = OtherText
        End Select
    End Sub

    Private Sub InitPage3()
        If Page3Done Then
            Return
        End If

        WizardPage3.PageTitle = [To].Language("Anwenderdaten", "Dati d'Utente", "User data")
        WizardPage3.PageDescription = StepDes(2)

        lb3Title.Text = [To].Language("Bitte wählen Sie ihre Sprache aus", "Per favore selezionate la Vs. Lingua", "Please select your language")
        lb3Title2.Text = [To].Language("Welche Art von Anwender sind sie?", "Quale tipo di utente siete?", "What kind of user do you are?")
        lbLanguage.Text = [To].Language("Sprache", "Lingua", "Language")

        chFirm.Text = [To].Language("Firma", "Azienda", "Firm")
        chPrivate.Text = [To].Language("Privatanwender", "Utente Privato", "Private User")
        ch3OtherFirmType.Text = [To].Language("Anderes", "Altro", "Other")
        tx3OtherFirmType.WatermarkText = [To].Language("Beschreibung", "Descrizione", "Description")

        If Not IsFromFile Then
            ' The user type defaults to "Firm" when the registry holds none, so a first run starts
            ' with the firm box checked.
            SetLanguage(Registry.Get(Path, "Language", Application.LanguageISO))
            SetFirmType(Registry.Get(Path, "UserType", "Firm"), Registry.Get(Path, "UserTypeText", ""))
        End If

        lb3Next.Text = NextText
        Page3Done = True
    End Sub
    ''' <summary>
    ''' Maps a language code to a combo index: "IT" gives 1, "EN" gives 2, and any other code,
    ''' including "DE", gives 0; GetLanguage does the reverse.
    ''' </summary>
    Private Sub SetLanguage(ByVal Language As String)
        Select Case Language
            Case "IT"
                cbLanguage.SelectedIndex = 1
            Case "EN"
                cbLanguage.SelectedIndex = 2
            Case Else
                cbLanguage.SelectedIndex = 0
        End Select
    End Sub
    ''' <summary>
    ''' Mirrors SetCountry: unknown types change nothing, and OtherText is used only with "Other".
    ''' </summary>
    Private Sub SetFirmType(ByVal UserType As String, ByVal OtherText As String)
        Select Case UserType
            Case "Firm"
                chFirm.Checked = True
            Case "Private"
                chPrivate.Checked = True
            Case "Other"
                ch3OtherFirmType.Checked = True
                tx3OtherFirmType.Text = OtherText
        End Select
    End Sub

    Private Sub InitPage4()
        If Page4Done Then
            Return
        End If

        WizardPage4.PageTitle = [To].Language("Adresse eingeben", "Immissione Inidirzzo", "Enter Address")
        WizardPage4.PageDescription = StepDes(3)
        lb4Title.Text = [To].Language("Bitte geben sie ihre Adresse ein", "Per favore immettere il Suo Indirizzo", "Please enter your Address Data")
        ' The name hints follow the user type chosen on page 3, e.g. first and last name for a
        ' private user; they are set only on the first visit.
        If chFirm.Checked Then
            txName1.WatermarkText = [To].Language("Name der Firma", "Nome dell'azienda", "Name of the Firm")
            txName2.WatermarkText = [To].Language("Zusatzname der Firma", "Nome esteso dell'azienda", "Extended name of the Firm")
        ElseIf chPrivate.Checked Then
            txName1.WatermarkText = [To].Language("Vorname", "Nome", "First Name")
            txName2.WatermarkText = [To].Language("Nachname", "Cognome", "Last Name")
        Else
            txName1.WatermarkText = [To].Language("Name der Organisation", "Nome dell'organizzazione", "Name of the Organization")
            txName2.WatermarkText = [To].Language("Zusatzname", "Estensione del nome", "Name extention")
        End If

        txAddress.WatermarkText = [To].Language("Strasse", "Via", "Address")
        txZip.WatermarkText = [To].Language("PLZ", "CAP", "ZIP")
        txCity.WatermarkText = [To].Language("Stadt", "Città", "City")

        If Not IsFromFile Then
            txName1.Text = Registry.Get(Path, "Name1", "")
            txName2.Text = Registry.Get(Path, "Name2", "")
            txAddress.Text = Registry.Get(Path, "Address", "")
            txZip.Text = Registry.Get(Path, "ZIP", "")
            txCity.Text = Registry.Get(Path, "City", "")
        End If

        lb4Next.Text = NextText
        Page4Done = True
    End Sub

    ''' <summary>
    ''' The texts are set once, but the layout and enabled state below are worked out again on every
    ''' visit, since they depend on the country and user type, which may change after going Back.
    ''' </summary>
    Private Sub InitPage5()
        If Not Page5Done Then
            WizardPage5.PageTitle = [To].Language("Kontakt eingeben", "Complettare Contatto", "Complete Contact")
            WizardPage5.PageDescription = StepDes(4)

            If chFirm.Checked Then
                lb5Title.Text = [To].Language("Bitte komplettieren sie die Adressdaten", "Per favore complettare l'Indirizzo", "Please complete the Contact Data")
            Else
                lb5Title.Text = [To].Language("Bitte die Kontakt Daten eingeben", "Per favore immettere il Contatto", "Please Enter your Contact Data")
            End If
            txEmail.WatermarkText = [To].Language("Email Adresse", "Indirizzo Mail", "Email Address")
            txTelefon.WatermarkText = [To].Language("Telefon Nummer", "Numero di telefono", "Telefon Number")

            lb5Title2.Text = [To].Language("Steuernummern", "Partita IVA e Codice Fiscale", "Tax Numbers")
            txVATId.WatermarkText = [To].Language("MwSt.-Nr.", "Partita IVA", "VAT Id Number")
            txTaxNumber.WatermarkText = [To].Language("Steuernummer", "Codice Fiscale", "Tax Number")
            chCompany.Text = [To].Language("Gesellschaft", "Società", "Company")


            If Not IsFromFile Then
                txEmail.Text = Registry.Get(Path, "Email", "")
                txTelefon.Text = Registry.Get(Path, "Phone", "")
                txVATId.Text = Registry.Get(Path, "VATId", "")
                txTaxNumber.Text = Registry.Get(Path, "TaxNumber", "")
                ' IsCompany is stored as a number; any nonzero value reads back as checked, and
                ' the "0" default leaves it clear.
                chCompany.Checked = (Val(Registry.Get(Path, "IsCompany", "0")) <> 0)
            End If
        End If

        ' Resets the tax field to the VAT field's position and hides the company box, so a layout
        ' left by an earlier Italian-firm visit does not remain.
        txTaxNumber.Left = txVATId.Left
        txTaxNumber.Width = txVATId.Width
        chCompany.Visible = False
        ' An Italian firm gets both fields enabled and the company box shown, with the tax field
        ' moved and narrowed to fixed values; a firm from any other country gets only the VAT
        ' field; private and other users get only the tax field.
        If chFirm.Checked Then
            txVATId.Enabled = chFirm.Checked
            txTaxNumber.Enabled = chIT.Checked
            If chIT.Checked Then
                txTaxNumber.Left = 194
                txTaxNumber.Width = 184
                chCompany.Visible = True
            End If
        ElseIf ch3OtherFirmType.Checked Then
            txVATId.Enabled = False
            txTaxNumber.Enabled = True
        Else
            txVATId.Enabled = False
            txTaxNumber.Enabled = True
        End If

        lb5Next.Text = NextText
        Page5Done = True
    End Sub

    Private Sub InitPage6()
        If Page6Done Then
            Return
        End If

        WizardPage6.PageTitle = [To].Language("Registrierung Versenden", "Inviare la Registrazione", "Send the Registration")
        WizardPage6.PageDescription = StepDes(5)

        lb6Title.Text = [To].Language("Registrierung versenden", "Inviare la Registrazione", "Send the Registration")
        lb6Des1.Text = [To].Language("Klicken sie hier um die Registrierung über das Internet zu versenden", _
                                   "Cliccate qui per inviare la Registrazione via Internet", _
                                   "Click on the button below to send the Registration by Internet")
        bUpload.Text = [To].Language("Über Internet versenden", "Inviare via Internet", "Upload the Registration")

        lb6Des2.Text = [To].Language("oder hier um die Datei auf einen Datenträger speichern", _
                                   "o cliccate qui per salvare il file su un disco", _
                                   "or click here to save the file to a disk")
        bSave.Text = [To].Language("Auf Datenträger speichern", "Salvare su disco", "Save to disk")

        lb6Des3.Text = [To].Language("oder hier um die Registrierung als Email Anlage zu öffnen", _
                                   "o cliccate qui per attaccarlo a una Mail.", _
                                   "or click below to attach it to an Email.")
        bMail.Text = [To].Language("Als Email Anlage öffnen", "Attaccare a una Mail", "Attach to a Mail")

        Page6Done = True
    End Sub

    ''' <summary>
    ''' Cancel sends nothing and only reports a Cancel result to the host.
    ''' </summary>
    Private Sub Wizard1_CancelButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Wizard1.CancelButtonClick
        CloseMe(Windows.Forms.DialogResult.Cancel)
    End Sub

    ''' <summary>
    ''' Finish uploads only if no send or save has been recorded since the last page change, then
    ''' closes with OK; the thank-you box appears only when no upload succeeded, since a successful
    ''' upload has already shown its own message.
    ''' </summary>
    Private Sub Wizard1_FinishButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Wizard1.FinishButtonClick
        If Not IsRegistrationSent Then
            SendRegistration()
        End If
        If Not IsSend Then
            [Do].Msg([To].Language("Vielen Dank für Ihre Geduld", "Grazie per la Sua pazienza", "Thank you very much"))
        End If
        CloseMe(Windows.Forms.DialogResult.OK)
    End Sub

    ''' <summary>
    ''' The wizard does not close itself; it raises AfterCloseRequest and leaves closing to whatever
    ''' handles the event. Several paths may raise it, e.g. a successful upload and then Finish.
    ''' </summary>
    Private Sub CloseMe(ByVal Result As Windows.Forms.DialogResult)
        RaiseEvent AfterCloseRequest(Me, New LicenseDialogResultEventArgs(Result))
    End Sub


    Private Sub Wizard1_WizardPageChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.WizardCancelPageChangeEventArgs) Handles Wizard1.WizardPageChanging
        ' Any page change resets the sent flag to the upload result, so a file save or email
        ' counts only until the user moves on; Finish will then upload again.
        IsRegistrationSent = IsSend

        ' Only the Next button validates; Back and other sources skip Validate, so the user can
        ' always return to a page with incomplete data.
        If e.PageChangeSource = DevComponents.DotNetBar.eWizardPageChangeSource.NextButton Then
            e.Cancel = Not Validate(e.OldPage)
            If e.Cancel Then Return
        End If

        ' Entering page N saves page N-1's answers to the registry before filling page N; this
        ' happens on Back moves too, e.g. Back from page 4 to 3 writes the country again.
        If e.NewPage Is WizardPage1 Then
            InitPage1()
        ElseIf e.NewPage Is WizardPage2 Then
            InitPage2()
        ElseIf e.NewPage Is WizardPage3 Then
            Registry.Set(Path, "Country", GetCountry())
            Registry.Set(Path, "CountryText", tx2OtherCountry.Text)
            InitPage3()
        ElseIf e.NewPage Is WizardPage4 Then
            Registry.Set(Path, "Language", GetLanguage())
            Registry.Set(Path, "UserType", GetUserType())
            Registry.Set(Path, "UserTypeText", tx3OtherFirmType.Text)
            InitPage4()
        ElseIf e.NewPage Is WizardPage5 Then
            Registry.Set(Path, "Name1", txName1.Text)
            Registry.Set(Path, "Name2", txName2.Text)
            Registry.Set(Path, "Address", txAddress.Text)
            Registry.Set(Path, "ZIP", txZip.Text)
            Registry.Set(Path, "City", txCity.Text)
            InitPage5()
        ElseIf e.NewPage Is WizardPage6 Then
            Registry.Set(Path, "Email", txEmail.Text)
            Registry.Set(Path, "Phone", txTelefon.Text)
            Registry.Set(Path, "VATId", txVATId.Text)
            Registry.Set(Path, "TaxNumber", txTaxNumber.Text)
            ' Stored as a number so that InitPage5 can read it back through Val.
            Registry.Set(Path, "IsCompany", Int(chCompany.Checked))
            InitPage6()
        End If
    End Sub

    ''' <summary>
    ''' The checks run in the order Italy, Austria, Germany, and any other state gives "Other", even
    ''' when no box is checked; Validate stops that case on Next.
    ''' </summary>
    Private Function GetCountry() As String
        If chIT.Checked Then
            Return "IT"
        ElseIf chAT.Checked Then
            Return "AT"
        ElseIf chDE.Checked Then
            Return "DE"
        Else
            Return "Other"
        End If
    End Function
    Private Function GetUserType() As String
        If chFirm.Checked Then
            Return "Firm"
        ElseIf chPrivate.Checked Then
            Return "Private"
        Else
            Return "Other"
        End If
    End Function
    ''' <summary>
    ''' A combo index of -1 (nothing selected) falls into Case Else and gives "DE".
    ''' </summary>
    Private Function GetLanguage() As String
        Select Case cbLanguage.SelectedIndex
            Case 2
                Return "EN"
            Case 1
                Return "IT"
            Case Else
                Return "DE"
        End Select
    End Function

    ''' <summary>
    ''' Returns whether the page being left may be left. Every failing branch shows a localized
    ''' message, and on page 5 also focuses the faulty field. Paths that reach the end of the
    ''' function without a Return yield the Boolean default, False, which blocks the move.
    ''' </summary>
    Private Function Validate(ByVal Page As DevComponents.DotNetBar.WizardPage) As Boolean
        If Page Is WizardPage1 Then
            Return True
        ElseIf Page Is WizardPage2 Then
            ' A named country is enough; "Other" needs non-blank text, so "   " is rejected.
            If chAT.Checked OrElse chDE.Checked OrElse chIT.Checked Then
                Return True
            ElseIf chOtherCountry.Checked AndAlso tx2OtherCountry.Text.Trim <> "" Then
                Return True
            Else
                [Do].Msg([To].Language("Sie müssen ein Land angeben", "Dovete indicare un Paese", "You need select one Country"))
                Return False
            End If
        ElseIf Page Is WizardPage3 Then
            If chFirm.Checked OrElse chPrivate.Checked Then
                Return True
            ElseIf ch3OtherFirmType.Checked AndAlso tx3OtherFirmType.Text.Trim <> "" Then
                Return True
            Else
                [Do].Msg([To].Language("Bitte die Anwendungsart angeben", "Per favore indicare il tipo di utilizzo", "Please select a type of appliation"))
                Return False
            End If
        ElseIf Page Is WizardPage4 Then
            ' The first test makes sure no field is empty; the second sets minimum lengths. E.g.
            ' ZIP "1234" (4 characters) passes, while "123" fails, and a 5-character address fails
            ' since more than 5 are needed. Zip and city lengths count untrimmed text.
            If txName1.Text.Trim > "" AndAlso txAddress.Text.Trim > "" AndAlso txZip.Text > "" AndAlso txCity.Text > "" Then
                If txName1.Text.Length > 2 AndAlso txAddress.Text.Length > 5 AndAlso txZip.Text.Length > 3 AndAlso txCity.Text.Length > 2 Then
                    Return True
                End If
            End If

            [Do].Msg([To].Language("Bitte die Adresse vollständig ausfüllen", "Per favore immettere l'indirizzo completo", "Please enter the complete Address"))
            Return False
        ElseIf Page Is WizardPage5 Then
            If txEmail.Text.Trim > "" AndAlso txEmail.Text.LastIndexOf(".") > txEmail.Text.LastIndexOf("@") AndAlso txEmail.Text.LastIndexOf("@") > 0 Then
                If chFirm.Checked Then
                    ' An Italian firm must have a valid Partita IVA in the VAT field; its tax
                    ' field holds a Codice Fiscale, or a second Partita IVA when the company box
                    ' is checked.
                    If chIT.Checked Then
                        Dim curPi As New Country.Italy.PartitaIva(CType(txVATId.Text, String))
                        If CType(curPi.Validate, Boolean) Then
                            If Not chCompany.Checked Then
                                Dim curCf As New Country.Italy.CodiceFiscale(CType(txTaxNumber.Text, String))
                                If CType(curCf.Validate, Boolean) Then
                                    Return True
                                Else
                                    [Do].Msg([To].Language("Die Steuernummer ist falsch", "Il Codice Fiscale è sbagliato", "The Tax Number is false"))
                                    txTaxNumber.Focus()
                                End If
                            Else
                                Dim curPi2 As New Country.Italy.PartitaIva(CType(txTaxNumber.Text, String))
                                If CType(curPi2.Validate, Boolean) Then
                                    Return True
                                Else
                                    [Do].Msg([To].Language("Die Steuernummer ist falsch", "Il Codice Fiscale è sbagliato", "The Tax Number is false"))
                                    txTaxNumber.Focus()
                                End If
                            End If
                        Else
                            [Do].Msg([To].Language("Die MwSt.-Nummer ist leer oder falsch", "La Partita IVA è vuota o sbagliata", "The VAT Id Number is empty or false"))
                            txVATId.Focus()
                        End If
                    Else
                        ' Non-Italian firms get only a length check: more than 4 non-blank
                        ' characters in the VAT field.
                        If CType(txVATId.Text.Trim.Length > 4, Boolean) Then
                            Return True
                        Else
                            [Do].Msg([To].Language("Die UmSt.-Nummer ist falsch", "La Partita IVA è sbagliata", "The VAT Id Number is false"))
                            txVATId.Focus()
                        End If
                    End If
                ElseIf (chPrivate.Checked AndAlso chIT.Checked) OrElse (ch3OtherFirmType.Checked AndAlso chIT.Checked) Then
                    If chIT.Checked Then
                        ' For an Italian "Other" user, a tax number shorter than 15 characters is
                        ' checked as a Partita IVA; private users, and longer entries, are checked
                        ' as a Codice Fiscale.
                        If txTaxNumber.Text.Length < 15 AndAlso Not chPrivate.Checked Then
                            Dim curPi3 As New Country.Italy.PartitaIva(txTaxNumber.Text)
                            If CType(curPi3.Validate(), Boolean) Then
                                Return True
                            Else
                                [Do].Msg([To].Language("Die Steuernummer ist falsch", "Il Codice Fiscale è sbagliato", "The Tax Number is false"))
                                txTaxNumber.Focus()
                            End If
                        Else
                            Dim curCf2 As New Country.Italy.CodiceFiscale(txTaxNumber.Text)
                            If CType(curCf2.Validate, Boolean) Then
                                Return True
                            Else
                                [Do].Msg([To].Language("Die Steuernummer ist falsch", "Il Codice Fiscale è sbagliato", "The Tax Number is false"))
                                txTaxNumber.Focus()
                            End If
                        End If
                    Else
                        If txTaxNumber.Text.Length > 4 Then
                            Return True
                        Else
                            [Do].Msg([To].Language("Die Steuernummer ist falsch", "Il Codice Fiscale è sbagliato", "The Tax Number is false"))
                            txTaxNumber.Focus()
                        End If
                    End If
                Else
                    ' Any non-Italian private or other user passes with just a valid email.
                    Return True
                End If
            Else
                [Do].Msg([To].Language("Die Emailadresse muss angegeben werden", "L'immissione dell'indirizzo Mail è obbligatorio", "Please enter youe Email Address"))
                txEmail.Focus()
            End If
        ElseIf Page Is WizardPage6 Then
            Return True
        End If

    End Function

    Public Event AfterCloseRequest(ByVal sender As Object, ByVal e As LicenseDialogResultEventArgs)


    ''' <summary>
    ''' The free-text country field is shown only while "Other" is checked.
    ''' </summary>
    Private Sub chOtherCountry_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chOtherCountry.CheckedChanged
        tx2OtherCountry.Visible = chOtherCountry.Checked
    End Sub


    Private Sub ch3Other_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch3OtherFirmType.CheckedChanged
        tx3OtherFirmType.Visible = ch3OtherFirmType.Checked
    End Sub


    ''' <summary>
    ''' For an Italian firm the VAT field gets a mask of a literal "IT" and then eleven digits in
    ''' groups. The first two positions are then selected and "IT" is written into them. All other
    ''' users get no mask.
    ''' </summary>
    Private Sub txVATId_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txVATId.Enter
        If chIT.Checked AndAlso chFirm.Checked Then
            txVATId.Mask = "\I\T >## ### ### ###"
            txVATId.SelectionStart = 0
            txVATId.SelectionLength = 2
            txVATId.SelectedText = "IT"
        Else
            txVATId.Mask = ""
        End If
    End Sub

    ''' <summary>
    ''' For Italian users, a company firm gets the eleven-digit mask, other firms and private users
    ''' get a sixteen-position mask of letters (?) and digits (#), and "Other" users get no mask;
    ''' '&gt;' forces upper case.
    ''' </summary>
    Private Sub txTaxNumber_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txTaxNumber.Enter
        If chIT.Checked Then
            If chCompany.Checked AndAlso chFirm.Checked Then
                txTaxNumber.Mask = ">## ### ### ###"
            ElseIf Not ch3OtherFirmType.Checked Then
                txTaxNumber.Mask = ">??? ??? ##?## ?### ?"
            Else
                txTaxNumber.Mask = ""
            End If
        Else
            txTaxNumber.Mask = ""
        End If
    End Sub

    ''' <summary>
    ''' Reacts only for Italy while the company box is visible, i.e. for an Italian firm on page 5.
    ''' Checking it copies the VAT number into an empty tax field with spaces removed, e.g. "12 345
    ''' 678 901" becomes "12345678901".
    ''' </summary>
    Private Sub chCompany_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chCompany.CheckedChanged
        If chIT.Checked AndAlso chCompany.Visible Then
            If chCompany.Checked Then
                txTaxNumber.Mask = ">## ### ### ###"
                If txTaxNumber.Text.Trim = "" AndAlso txVATId.Text > "" Then txTaxNumber.Text = txVATId.Text.Replace(" ", "")
            Else
                txTaxNumber.Mask = ">??? ??? ##?## ?### ?"
            End If
            txTaxNumber.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The dialog starts in the folder remembered in the registry, or on the desktop the first
    ''' time, and stores the chosen file's folder for the next time.
    ''' </summary>
    Private Sub bOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOpen.Click
        Dim curFilter As New Data.FileFilter()
        curFilter.Add([To].Language("Registrierungsdatei", "File di Registrazione", "Registration File"), "Registration")

        Dim curDir As New Data.Dir(Registry.Get(Path, "DefaultDir", CType(CType(Data.Dir.SpecialDirs.DesktopDirectory, NorlaRix.Data.FileId).LongName, String)))
        Dim curFile As Data.File = Data.File.OpenFile(curDir, "", "", curFilter)
        If curFile IsNot Nothing Then
            Registry.Set(Path, "DefaultDir", CType(curFile.Dir, NorlaRix.Data.FileId).LongName)
            OpenFromFile(curFile)
        End If
    End Sub

    ''' <summary>
    ''' Looks in the application's program folder for a *.Registration file, then for a *.License
    ''' file, and imports the first match; when both searches find nothing, nothing changes.
    ''' </summary>
    Private Sub CheckForFile()
        Dim curDir As Data.Dir = Application.BinDir
        Dim curFiles As Data.Files = curDir.Files("*.Registration")
        If curFiles.Count = 0 Then curFiles = curDir.Files("*.License")
        ' The count works as the condition here: any nonzero count counts as true.
        If curFiles.Count Then OpenFromFile(curFiles(0))
    End Sub
    ''' <summary>
    ''' Fills every page's controls from the server's import of the file and sets IsFromFile, so the
    ''' InitPage methods later skip registry defaults. The controls are filled before their pages
    ''' are first shown.
    ''' </summary>
    Private Sub OpenFromFile(ByVal File As Data.File)
        Dim curData As Server.CustomerData = My.Master.Licenser.Server.ImportRegistrationFile(File)
        SetCountry(curData.Country, curData.Country)
        SetLanguage(curData.Language)
        SetFirmType(curData.UserType, curData.UserType)
        txName1.Text = curData.Name
        txName2.Text = curData.Name2
        txAddress.Text = curData.Address
        txZip.Text = curData.Zip
        txCity.Text = curData.City
        txEmail.Text = curData.Email
        txTelefon.Text = curData.Telefon
        txVATId.Text = curData.VATId
        txTaxNumber.Text = curData.TaxNumber
        ' A tax number shorter than 16 characters is taken as a company number, e.g. 11 digits
        ' ticks the box while a 16-character one leaves it clear.
        chCompany.Checked = (curData.TaxNumber > "" AndAlso curData.TaxNumber.Length < 16)
        IsFromFile = True
    End Sub


    Private Sub bUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bUpload.Click
        SendRegistration()
    End Sub

    Private Sub bSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSave.Click
        SaveToFile()
    End Sub

    Private Sub bMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bMail.Click
        SendEmail()
    End Sub

    ''' <summary>
    ''' Builds the data for upload, file and email from the current controls. When the default
    ''' seller has no id, a fixed built-in seller record is used.
    ''' </summary>
    Private Function Save() As Server.LicensingFileData
        Dim curData As New Server.LicensingFileData()
        If My.Master.ApplicationData.DefaultSeller.Id = "" Then
            curData.Seller = New Server.SellerData() With {.Id = "NorlaRix", .Name = "NorlaRix", .Email = "info@vendor.example", .Telefon = "+39 0000 000 000"}
        Else
            curData.Seller = My.Master.ApplicationData.DefaultSeller
        End If

        curData.Customer = New Server.CustomerData With {.Name = txName1.Text, .Name2 = txName2.Text, .Address = txAddress.Text, .Zip = txZip.Text, .City = txCity.Text, _
                                                         .Country = GetCountry(), .UserType = GetUserType(), .Language = GetLanguage(), _
                                                         .VATId = txVATId.Text, .TaxNumber = txTaxNumber.Text, .Email = txEmail.Text, .Telefon = txTelefon.Text, .UserName = My.Master.UserName}
        Return curData
    End Function

    Private IsRegistrationSent As Boolean
    Private IsSend As Boolean

    ''' <summary>
    ''' Hands the built data to the licensing server and branches on its answer. Accepted by a
    ''' non-seller user: thanks, IsSend set, close with OK. License already on the server: try to
    ''' fetch it, report the outcome and close with OK. Any other answer: show the result name and
    ''' keep the wizard open. Every path, including a refusal, marks the registration as sent until
    ''' the next page change.
    ''' </summary>
    Private Function SendRegistration() As Boolean
        [Do].CursorWait()
        Dim OK As Boolean

        My.Master.Licenser.Server.LicensingData = Save()
        Dim curResult As LicService.SendResults = My.Master.Licenser.Server.SendRegistration()
        [Do].CursorReset()

        Dim Msg1, Msg2, Msg3, Msg As String
        Select Case curResult
            Case LicService.SendResults.RegistrationAccepted

                Dim Seller As Server.SellerData = My.Master.Licenser.User.Seller
                ' When the licensing user is a seller, an accepted registration shows no message,
                ' leaves IsSend false and does not close.
                If Not Seller.IsSeller Then
                    Msg1 = "Die Registrierung wurde erfolgreich an der Server gesandt." & vbCrLf & vbCrLf & "Vielen Dank!"
                    Msg3 = "La registrazione è stata inviata con successo." & vbCrLf & vbCrLf & "Tante grazie!"
                    Msg2 = "The registration was successfully sent to the Server." & vbCrLf & vbCrLf & "Thank you very much"
                    Msg = [To].Language(Msg1, Msg3, Msg2)
                    [Do].Msg(Msg, MsgBoxStyle.Information, Me.ParentForm.Text)
                    IsSend = True
                    CloseMe(DialogResult.OK)
                End If
            Case LicService.SendResults.LicenseExists
                If My.Master.Licenser.GetLicense Then
                    Msg1 = "Die Lizenz ist bereits auf dem Server vorhanden. Sie haben gerade eine Kopie erhalten"
                    Msg3 = "La licenza è già presente sul server. Ho appena ricevuto una copia"
                    Msg2 = "The license allready exists on the server. You got a fresh copy"
                    Msg = [To].Language(Msg1, Msg3, Msg2)
                    [Do].Msg(Msg)
                Else
                    Msg1 = "Die Lizenz ist bereits auf dem Server vorhanden aber die Übermittlung der Kopie war nicht erfolgreich"
                    Msg3 = "La licenza è già presente sul server ma la ricezione della copia non è riuscita"
                    Msg2 = "The license allready exists on the server but the reception of the copy was not successfully"
                    Msg = [To].Language(Msg1, Msg3, Msg2)
                    [Do].Msg(Msg, MsgBoxStyle.Critical)
                End If
                CloseMe(DialogResult.OK)
            Case Else
                Msg1 = "Die Registrierung wurde vom Server abgelehnt oder der Server ist nicht erreichbar"
                Msg3 = "La registrazione non è stata accettata dal Server o il Server non è raggiungibile"
                Msg2 = "The Registration file was refused by the Server or the Server is not available"
                Msg = [To].Language(Msg1, Msg3, Msg2)
                [Do].Msg(Msg & vbCrLf & vbCrLf & curResult.ToString, MsgBoxStyle.Exclamation, Me.ParentForm.Text)
        End Select

        IsRegistrationSent = True

        Return OK
    End Function

    ''' <summary>
    ''' Builds the registration file and saves it to the desktop under its own name. Only a
    ''' completed save opens that folder and closes the wizard, yet the sent flag is set either way.
    ''' </summary>
    Private Sub SaveToFile()
        Dim File As Data.File
        Dim Dir As Data.Dir

        [Do].CursorWait()
        My.Master.Licenser.Server.LicensingData = Save()
        File = My.Master.Licenser.Server.GetRegistrationFile()

        Dir = Data.Dir.SpecialDirs.DesktopDirectory

        [Do].CursorReset()
        If File.SaveAs(Dir.File(File.Name), "").Done Then
            Dir.Show()
            CloseMe(DialogResult.OK)
        End If

        IsRegistrationSent = True
    End Sub

    ''' <summary>
    ''' Opens the default mail program with the registration file attached and the application name
    ''' in the subject, then closes with OK. Whether the mail is really sent is left to the user.
    ''' </summary>
    Private Sub SendEmail()
        Dim TmpFile As Data.File

        [Do].CursorWait()
        My.Master.Licenser.Server.LicensingData = Save()
        TmpFile = My.Master.Licenser.Server.GetRegistrationFile()

        IsRegistrationSent = True
        Remoting.Master.MailMaster.OpenStandardEmail("info@vendor.example", [To].Language("Registrierung", "Registrazione", "Registration") & " " & My.Master.Licenser.Application.Name, "", TmpFile)

        CloseMe(DialogResult.OK)
    End Sub

End Class
End Namespace
