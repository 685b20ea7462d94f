Imports cc.NorlaRix.AI

Namespace Control
''' <summary>
''' The settings dialog: language, temperature (creativity, 0 to 2), dark mode, and the chat
''' server (its base URL and key). OK keeps them: the settings in the layout bag of the context,
''' the language under "MyAIM.Language", the server in OpenAi's settings.
''' </summary>
Public Class AISettingsEditor
    Inherits Form

    Public Shared DefaultText As String = [To].Language("Einstellungen", "Impostazioni", "Settings")

    Private Context As AITextControlContext
    Friend ReadOnly cbLanguage As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
    Friend ReadOnly txTemperature As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 160, .AllowedChars = "0123456789.,"}
    Friend ReadOnly cbDarkMode As New CheckBox With {.Dock = DockStyle.Top}
    Friend ReadOnly txBaseUrl As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 160}
    Friend ReadOnly txApiKey As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 160}
    Friend WithEvents bSave As New DCButtonX With {.Dock = DockStyle.Bottom, .Height = 32}

    Public Sub New()
        txApiKey.TextBox.UseSystemPasswordChar = True
        For Each c As System.Windows.Forms.Control In New System.Windows.Forms.Control() {bSave, txApiKey, txBaseUrl, cbDarkMode, txTemperature, cbLanguage}
            Controls.Add(c)
        Next
        Name = "AISettingsEditor"
        ClientSize = New Size(520, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        Text = DefaultText
        cbLanguage.Items.AddRange(New Object() {World.LanguageIds.German, World.LanguageIds.Italian, World.LanguageIds.English})
        cbLanguage.SelectedItem = Context.AISettings.LanguageId
        txTemperature.LabelText = [To].Language("Kreativität (0 bis 2)", "Creatività (da 0 a 2)", "Creativity (0 to 2)")
        txTemperature.Value = Context.AISettings.Temperature.ToString(Globalization.CultureInfo.InvariantCulture)
        cbDarkMode.Text = [To].Language("Dunkler Modus", "Modalità scura", "Dark mode")
        cbDarkMode.Checked = CBool(Context.AISettings.IsDarkMode)
        txBaseUrl.LabelText = [To].Language("Chat-Server", "Server chat", "Chat server")
        txBaseUrl.Value = OpenAi.BaseUrl
        txApiKey.LabelText = [To].Language("API-Schlüssel", "Chiave API", "API key")
        txApiKey.Value = OpenAi.ApiKey(Context)
        bSave.Text = cc.My.Texts.Save
        SetLayout(Name)
    End Sub

    Private ReadOnly Property Temperature As Decimal
        Get
            Dim Value As Decimal
            If Decimal.TryParse(txTemperature.Value.Replace(",", "."), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, Value) AndAlso Value >= 0 AndAlso Value <= 2 Then Return Value
            Return -1
        End Get
    End Property

    Private Sub bSave_Click(sender As Object, e As EventArgs) Handles bSave.Click
        If Temperature < 0 Then
            [Do].Msg(txTemperature.LabelText & ": " & [To].Language("Der Wert ist ungültig", "Il valore non è valido", "The value is not valid"))
            Return
        End If
        With Context.AISettings
            .Temperature = Temperature
            .IsDarkMode = cbDarkMode.Checked
            If cbLanguage.SelectedItem IsNot Nothing Then .LanguageId = CType(cbLanguage.SelectedItem, World.LanguageIds)
            cc.My.LayoutMaster.BagValue(Context.LayoutId) = .ToBag()
        End With
        OpenAi.BaseUrl = txBaseUrl.Value.Trim
        OpenAi.ApiKey(Context) = txApiKey.Value.Trim
        cc.My.LayoutMaster.BooleanValue("MyAIM.IsFSDone") = True
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
End Namespace
