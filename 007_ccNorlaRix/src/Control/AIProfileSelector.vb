' A WinForms user control that lists AI profiles and gathers the settings, model, license, payment
' and application-info labels into one panel. Fill must be called first: it stores the context,
' localizes the label texts from their designer markup, and hands the profile collection to the
' embedded profile list. Selecting or creating a profile stores it in mAIProfile and raises
' AfterExecuteClick. Editing a profile goes through Context.DoAfterEditAIProfile. The license and
' payment editors are created only on first use, each inside its own panel. Clicking their label,
' or the editor's own AfterClick, toggles that panel.
Imports DevComponents.DotNetBar
Imports cc.NorlaRix.AI
Namespace Control
Public Class AIProfileSelector
    Public Sub Fill(Context As AITextControlContext)
        ' Context is stored before anything else because EnableButtons, the lazy editor properties
        ' and the event handlers all read it.
        Me.Context = Context

        Context.AILicense.CheckBase()

        bExecute.Text = AITextControlContext.Texts.Profile

        AIProfilesControl.Fill(Context)
        ' An empty collection gets one blank item, so the profile list never starts empty.
        If Context.AIProfiles.Count = 0 Then Context.AIProfiles.AddEmptyItem()
        SetData(Context.AIProfiles)

        SetLabelText(lbSettings, "Settings", Control.AISettingsEditor.DefaultText, [To].Language(
            "Sprache, Kreativitätsgrad der AI und anderes einstellen",
            "Imposta la lingua, creatività dell'IA e altro",
            "Set Language, creativity of the AI and other"))
        SetAIModelText(True)
        ' The application-info and update labels appear only when the context is not bound.
        ' Otherwise they are hidden along with the spacer above them.
        If Not Context.IsWinCoBound Then
            SetLabelText(lbAppInfo, "AI Master", cc.NorlaRix.Application.Text, cc.NorlaRix.Application.VersionText + " - Copyright by NorlaRix Hans Beispiel")
            SetLabelText(lbUpdate, "Update", [To].Language(
            "Programm aktualisieren",
            "Aggiornamento programma",
            "Programm update"), [To].Language(
            "Lade das letzte Programm-Update herunter und installiere es",
            "Scarica e installa l'ultimo aggiornamento del programma",
            "Download and install the last programm update"))
        Else
            lbSpace.Visible = False
            lbAppInfo.Visible = False
            lbUpdate.Visible = False
        End If

        ' The designer fore color is captured before SetLicenseText runs, so that color can be
        ' restored when the base license becomes enabled again.
        lbLicenseFC = lbLicense.ForeColor
        SetLicenseText(True)

        SetLabelText(lbPayment, "Payment", Control.AIPaymentEditor.DefaultText, [To].Language(
            "tätige eine Zahlung",
            "fai un pagamento",
            "make a payment"))

        ' The customer-payment entry label is offered only in the developer environment.
        If cc.NorlaRix.Application.IsDeveloperEnvironment Then
            SetLabelText(lbMAPayment, "MAPayment", Control.MAPaymentEditor.DefaultText, [To].Language(
            "trage die Zahlung eines Kunden ein",
            "inserisci il pagamento di un cliente",
            "insert a customer payment"))
        Else
            lbMAPayment.Visible = False
        End If
        Dim German As String = "Klicke links auf das Profil um es zu wechseln oder auf die Schaltfläche 'Profil' um es zu bearbeiten."
        Dim Italian As String = "Clicca a sinistra sul profilo per cambiarlo o sul pulsante 'Profilo' per modificarlo."
        Dim English As String = "Click on the profile on the left to switch it or on the 'Profile' button to edit it."
        lbInfo.Text = [To].Language(German, Italian, English)

        bOpen.Tooltip = [To].Language(
            "öffne eine Parameter Vorlage",
            "aprire un modello di parametri",
            "open a parameter template")
        bSaveAs.Tooltip = [To].Language(
            "die aktuelle Parameter Vorlage speichern als",
            "salva il modello di parametri attivo con nome",
            "save the active parameter template as")

        ' Runs after SetData, so the button state reflects the profiles just loaded.
        EnableButtons()
    End Sub
    Private WithEvents Context As AITextControlContext
    Private AIProfiles As AIProfiles
    ''' <summary>
    ''' Can be called again later to swap in another collection. The embedded list is refreshed and
    ''' the execute button re-evaluated each time.
    ''' </summary>
    Public Sub SetData(AIProfiles As AIProfiles)
        Me.AIProfiles = AIProfiles
        Me.AIProfilesControl.SetData(AIProfiles)
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Shuts down the embedded profile list and any editors that were actually created, then
    ''' disposes this control.
    ''' </summary>
    Public Sub Quit()
        Me.AIProfilesControl.Quit()
        If mAILicenseEditor IsNot Nothing Then mAILicenseEditor.Quit()
        If mAIPaymentEditor IsNot Nothing Then mAIPaymentEditor.Quit()
        If mMAPaymentEditor IsNot Nothing Then mMAPaymentEditor.Quit()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds a label's markup. Part1 is the designer text up to "&lt;/b&gt;" plus the next three
    ''' characters, with ofPart1 replaced by toPart1. Part2 is appended after it. Everything after
    ''' Part1 is dropped from the visible text. For lbAIModel and lbAppInfo, the tail starting at
    ''' "&lt;br&gt;" is kept so a click can expand the label. For example, for lbSettings,
    ''' "Settings" inside the bold part becomes AISettingsEditor.DefaultText.
    ''' </summary>
    Private Sub SetLabelText(Label As LabelX, ofPart1 As String, toPart1 As String, Part2 As String)
        Dim Text As String = Label.Text
        Dim n As Integer = Text.IndexOf("</b>")
        Dim Part1 As String = Text.Substring(0, n + 7).Replace(ofPart1, toPart1)
        n = Text.IndexOf("<br>")
        If n > 0 Then
            If Label Is lbAIModel Then
                AIModelCloseText = Part1 + Part2
                ' The model label is rewritten each time the model changes, and those later calls
                ' read the already shortened text. Only the tail captured on the first call is
                ' therefore kept.
                If AIModelOpenText Is Nothing Then AIModelOpenText = Text.Substring(n)
            ElseIf Label Is lbAppInfo Then
                AppInfoCloseText = Part1 + Part2
                AppInfoOpenText = Text.Substring(n)
            End If

        End If
        Label.Text = Part1 + Part2

    End Sub
    Private mAIProfile As AIProfile
    Public ReadOnly Property SelectedAIProfile As AIProfile
        Get
            Return mAIProfile
        End Get
    End Property
    ''' <summary>
    ''' The execute button is enabled only when the context has a selected profile, since
    ''' bExecute_Click edits it without a null check.
    ''' </summary>
    Private Sub EnableButtons()
        bExecute.Enabled = Context.SelectedAIProfile IsNot Nothing
    End Sub
    ''' <summary>
    ''' The new profile is kept only if its edit is confirmed. A further blank item is then appended
    ''' for the next "new" slot, the context is notified, and the profile is reported as selected
    ''' via AfterExecuteClick.
    ''' </summary>
    Private Sub AIProfilesControl_AfterNewProfileClick(sender As Object, e As AIProfileEventArgs) Handles AIProfilesControl.AfterNewProfileClick
        If e.AIProfile.Edit() Then
            e.AIProfile.Parent.AddNextNewItem()
            Dim ee As New AIProfileEventArgs(e.AIProfile)
            Context.DoAfterEditAIProfile(ee)
            mAIProfile = e.AIProfile
            RaiseEvent AfterExecuteClick(Me, e)
        End If
    End Sub

    Private Sub AIProfilesControl_AfterProfileSelect(sender As Object, e As AIProfileEventArgs) Handles AIProfilesControl.AfterProfileSelect
        ' A profile with an empty prompt in a collection of exactly two items is opened for
        ' editing instead of being executed. Any other profile becomes the selected profile and
        ' raises AfterExecuteClick.
        If e.AIProfile.Prompt = String.Empty AndAlso e.AIProfile.Parent.Count = 2 Then
            If e.AIProfile.Edit() Then
                Dim ee As New AIProfileEventArgs(e.AIProfile)
                Context.DoAfterEditAIProfile(ee)
            End If
        Else
            mAIProfile = e.AIProfile
            RaiseEvent AfterExecuteClick(Me, e)
        End If

    End Sub
    Private Sub bExecute_Click(sender As Object, e As EventArgs) Handles bExecute.Click
        ' Only a confirmed edit is forwarded to the context.
        If Context.SelectedAIProfile.Edit Then
            Dim ee As New AIProfileEventArgs(Context.SelectedAIProfile)
            Context.DoAfterEditAIProfile(ee)
        End If
    End Sub

    Public Event AfterExecuteClick(sender As Object, e As System.EventArgs)

    Private AIModelCloseText As String
    Private AIModelOpenText As String
    Private AppInfoCloseText As String
    Private AppInfoOpenText As String

    Private Sub lbAIModel_Click(sender As Object, e As EventArgs) Handles lbAIModel.Click
        ' The label height doubles as the expanded/collapsed flag: 64 means expanded, 48
        ' collapsed. The expanded text appends the stored tail, with its "Training" and "Tokens"
        ' placeholders replaced by localized wording.
        If lbAIModel.Height = 64 Then
            lbAIModel.Height = 48
            lbAIModel.Text = AIModelCloseText
            lbAIModel.BackColor = SystemColors.Control
            lbAIModel.ForeColor = SystemColors.WindowText
        Else
            lbAIModel.Height = 64
            lbAIModel.Text = AIModelCloseText + AIModelOpenText.Replace(
                "Training", [To].Language("Trainingsdaten bis September 2021",
                                        "Dati di addestramento fino a settembre 2021",
                                        "Training data up to September 2021")).Replace(
                "Tokens", "Max tokens 4.096")
            lbAIModel.BackColor = AITextControlContext.Colors.ProfileContainerBC
            lbAIModel.ForeColor = SystemColors.Window
        End If
    End Sub
    Private Sub lbSettings_Click(sender As Object, e As EventArgs) Handles lbSettings.Click
        RaiseEvent AfterSetingsClick(Me, e)
    End Sub
    Public Event AfterSetingsClick(sender As Object, e As System.EventArgs)

    Private Sub lbUpdate_Click(sender As Object, e As EventArgs) Handles lbUpdate.Click
        Global.cc.NorlaRix.My.AIMaster.MakeUpdate()
    End Sub
    Private Sub lbAppInfo_Click(sender As Object, e As EventArgs) Handles lbAppInfo.Click
        ' Same toggle as the model label, using 124 as the expanded height and 48 as the collapsed
        ' height.
        If lbAppInfo.Height = 124 Then
            lbAppInfo.Height = 48
            lbAppInfo.Text = AppInfoCloseText
            lbAppInfo.BackColor = SystemColors.Control
            lbAppInfo.ForeColor = SystemColors.WindowText
        Else
            lbAppInfo.Height = 124
            lbAppInfo.Text = AppInfoCloseText + AppInfoOpenText
            lbAppInfo.BackColor = AITextControlContext.Colors.ProfileContainerBC
            lbAppInfo.ForeColor = SystemColors.Window
        End If
    End Sub

    Private lbLicenseFC As Color

    ''' <summary>
    ''' Opens the panel when the editor has not been created yet or is not visible. Reading the
    ''' AILicenseEditor property creates it on that first call. WinForms reports a child as not
    ''' visible while its parent panel is hidden, so a second click closes the panel. Layout is
    ''' suspended so the color and visibility changes appear together.
    ''' </summary>
    Private Sub lbLicense_Click(sender As Object, e As EventArgs) Handles lbLicense.Click
        Me.SuspendLayout()
        If mAILicenseEditor Is Nothing OrElse Not mAILicenseEditor.Visible Then
            lbLicense.BackColor = AITextControlContext.Colors.ChatResponseDark
            lbLicense.ForeColor = SystemColors.Window
            mAILicenseEditor = AILicenseEditor
            panelLicense.Visible = True
        Else
            panelLicense.Visible = False
            lbLicense.BackColor = SystemColors.Control
            ' When the panel is closed, the label is shown in OrangeRed while the base license is
            ' not enabled.
            If IsBaseEnabled Then
                lbLicense.ForeColor = SystemColors.WindowText
            Else
                lbLicense.ForeColor = Color.OrangeRed
            End If
        End If
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' A click inside the editor is routed through the label handler, so the editor can close its
    ''' own panel.
    ''' </summary>
    Private Sub mAILicenseEditor_AfterClick(sender As Object, e As System.EventArgs) Handles mAILicenseEditor.AfterClick
        lbLicense_Click(sender, e)
    End Sub
    Private WithEvents mAILicenseEditor As AILicenseEditor
    ''' <summary>
    ''' Lazily creates the editor on first access. The panel height is sized from the editor's
    ''' designed height before the editor is docked to fill the panel.
    ''' </summary>
    Public ReadOnly Property AILicenseEditor As AILicenseEditor
        Get
            If mAILicenseEditor Is Nothing Then
                mAILicenseEditor = New AILicenseEditor
                mAILicenseEditor.Fill(Context)
                panelLicense.Height = mAILicenseEditor.Height
                mAILicenseEditor.Dock = System.Windows.Forms.DockStyle.Fill
                mAILicenseEditor.Parent = panelLicense
            End If
            Return mAILicenseEditor
        End Get
    End Property
    ''' <summary>
    ''' Same toggle pattern as the license label, for the payment panel.
    ''' </summary>
    Private Sub lbPayment_Click(sender As Object, e As EventArgs) Handles lbPayment.Click
        Me.SuspendLayout()
        If mAIPaymentEditor Is Nothing OrElse Not mAIPaymentEditor.Visible Then
            lbPayment.BackColor = AITextControlContext.Colors.ChatResponseDark
            lbPayment.ForeColor = SystemColors.Window
            mAIPaymentEditor = AIPaymentEditor
            panelAIPayment.Visible = True
        Else
            panelAIPayment.Visible = False
            lbPayment.BackColor = SystemColors.Control
            lbPayment.ForeColor = SystemColors.WindowText
        End If
        Me.ResumeLayout()
    End Sub
    Private Sub mAIPaymentEditor_AfterClick(sender As Object, e As System.EventArgs) Handles mAIPaymentEditor.AfterClick
        lbPayment_Click(sender, e)
    End Sub

    Private WithEvents mAIPaymentEditor As AIPaymentEditor
    Public ReadOnly Property AIPaymentEditor As AIPaymentEditor
        Get
            If mAIPaymentEditor Is Nothing Then
                mAIPaymentEditor = New AIPaymentEditor
                mAIPaymentEditor.Fill(Context)
                panelAIPayment.Height = mAIPaymentEditor.Height
                mAIPaymentEditor.Dock = System.Windows.Forms.DockStyle.Fill
                mAIPaymentEditor.Parent = panelAIPayment
            End If
            Return mAIPaymentEditor
        End Get
    End Property

    ''' <summary>
    ''' Same toggle pattern as the license label. After opening, focus moves to the editor's
    ''' license-code field.
    ''' </summary>
    Private Sub lbMAPayment_Click(sender As Object, e As EventArgs) Handles lbMAPayment.Click
        Me.SuspendLayout()
        If mMAPaymentEditor Is Nothing OrElse Not MAPaymentEditor.Visible Then
            lbMAPayment.BackColor = AITextControlContext.Colors.ChatResponseDark
            lbMAPayment.ForeColor = SystemColors.Window
            mMAPaymentEditor = MAPaymentEditor
            panelMAPayment.Visible = True
            MAPaymentEditor.txLicenseCode.Focus()
        Else
            panelMAPayment.Visible = False
            lbMAPayment.BackColor = SystemColors.Control
            lbMAPayment.ForeColor = SystemColors.WindowText
        End If
        Me.ResumeLayout()
    End Sub
    Private Sub mMAPaymentEditor_AfterClick(sender As Object, e As System.EventArgs) Handles mMAPaymentEditor.AfterClick
        lbMAPayment_Click(sender, e)
    End Sub
    Private WithEvents mMAPaymentEditor As MAPaymentEditor
    ''' <summary>
    ''' Lazily created and sized into panelMAPayment, just like the other editors.
    ''' </summary>
    Public ReadOnly Property MAPaymentEditor As MAPaymentEditor
        Get
            If mMAPaymentEditor Is Nothing Then
                mMAPaymentEditor = New MAPaymentEditor
                mMAPaymentEditor.Fill(Context)
                panelMAPayment.Height = mMAPaymentEditor.Height
                mMAPaymentEditor.Dock = System.Windows.Forms.DockStyle.Fill
                mMAPaymentEditor.Parent = panelMAPayment
            End If
            Return mMAPaymentEditor
        End Get
    End Property

    Private Sub bOpen_Click(sender As Object, e As EventArgs) Handles bOpen.Click
        ' The file dialog is keyed by the layout id plus ".FileAipt", and the filter comes from
        ' the AI master.
        Dim File = cc.My.LayoutMaster.GetOpenFile(Me.Context.LayoutId + ".FileAipt", String.Empty, Global.cc.NorlaRix.My.AIMaster.GetFileFilter(True), bOpen.Tooltip)
        If File IsNot Nothing Then
            If Context.AIProfiles.AddProfileFrom(File) Then

            End If
        End If
    End Sub

    Private Sub bSaveAs_Click(sender As Object, e As EventArgs) Handles bSaveAs.Click
        ' The suggested file name is the selected profile's text plus ".aipt".
        Dim File = cc.My.LayoutMaster.GetFile(Me.Context.LayoutId + ".FileAipt", Context.SelectedAIProfile.Text + ".aipt", Global.cc.NorlaRix.My.AIMaster.GetFileFilter(True), bSaveAs.Tooltip)
        If File IsNot Nothing Then
            If Context.AIProfiles.SaveProfileAs(File) Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds the last model name shown, so the label is rewritten only when the model actually
    ''' changes.
    ''' </summary>
    Private mAIModel As String
    Private Sub Context_AfterAIModelChange(sender As Object, e As EventArgs) Handles Context.AfterAIModelChange
        SetAIModelText(False)
    End Sub
    Private Sub SetAIModelText(IsFromFill As Boolean)
        ' IsFromFill forces the first write, since mAIModel starts as Nothing. A name such as
        ' "gpt-x" is displayed as "GPT-x".
        If mAIModel <> OpenAi.AIModelName OrElse IsFromFill Then
            mAIModel = OpenAi.AIModelName
            SetLabelText(lbAIModel, "AI Model", [To].Language("KI Model", "Modello IA", "AI Model"),
                         "OpenAI model " + OpenAi.AIModelName.Replace("gpt", "GPT"))
        End If
    End Sub
    ''' <summary>
    ''' Starts True and is then synchronized with the license in SetLicenseText. lbLicense_Click
    ''' also reads it to choose the collapsed text color.
    ''' </summary>
    Private IsBaseEnabled As Boolean = True
    Private Sub Context_AfterBaseCheck(sender As Object, e As EventArgs) Handles Context.AfterBaseCheck
        SetLicenseText(False)
    End Sub

    Private Sub SetLicenseText(IsFromFill As Boolean)
        ' Updates only when the base-license state differs from the last one seen, or when called
        ' from Fill. The color is set first, then the label text is rebuilt with the license's own
        ' description.
        If IsBaseEnabled <> Context.AILicense.IsBaseLicEnabled OrElse IsFromFill Then
            IsBaseEnabled = Context.AILicense.IsBaseLicEnabled
            If Not IsBaseEnabled Then
                lbLicense.ForeColor = Color.OrangeRed
            Else
                lbLicense.ForeColor = lbLicenseFC
            End If

            Dim Part1 As String = Control.AILicenseEditor.DefaultText
            SetLabelText(lbLicense, "License", Part1, Context.AILicense.Base.GetLicenseText())
        End If
    End Sub
End Class
End Namespace
