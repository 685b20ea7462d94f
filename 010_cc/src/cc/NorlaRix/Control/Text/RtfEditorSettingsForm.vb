' Dialog that lets the user view and edit the font defaults held in an RtfTextSettings object.
' Fill must run first: it sets the localized captions, loads the font name, size and setting type
' into the controls, and then marks the form as filled. GetData writes the current control values
' back into a settings object. The OK button closes the dialog with DialogResult OK, which tells
' the caller to read the values.
Namespace cc.NorlaRix.Control.Text
Public Class RtfEditorSettingsForm

    ''' <summary>
    ''' Stays False until Fill finishes, so the size combo handler does nothing while Fill is still
    ''' loading values.
    ''' </summary>
    Private IsFilled As Boolean
    Public Sub Fill(ByVal Settings As RtfTextSettings)

        Me.Text = [To].Language("Schrifteinstellung", "Impostazione carattere", "Font settings")
        Me.lbFont.Text = [To].Language("Standard Schrift", "Carattere standard", "Standard font") & ":"
        Me.bCancel.Text = cc.My.Texts.Close

        Me.comboFont.ComboBoxEx.Text = Settings.DefaultFontName
        Me.comboFontSize.ComboBoxEx.Text = Settings.DefaultFontSize.ToString
        rd1.Text = [To].Language("Die Default Schrift von Hand setzen", "Settare il carattere default manualmente", "Set the default font manually")
        rd2.Text = [To].Language("Den RTF-Editor mit dieser Schrift initialisieren", "Initializzare l'editore RTF con questo carattere", "Initialize the RTF editor with this font")
        rd3.Text = [To].Language("Diese Schriftart und -größe immer automatisch setzen", "Settare sempre questo carattere e grandezza in automatico ", "Set always automatically this font and size")
        Select Case Settings.DefaultSettingType
            Case RtfTextSettings.DefaultSettingTypes.ByHand
                Me.rd1.Checked = True
            Case RtfTextSettings.DefaultSettingTypes.InitRtfByDefault
                Me.rd2.Checked = True
            Case RtfTextSettings.DefaultSettingTypes.FixedRtfAlways
                Me.rd3.Checked = True
            ' Any unrecognized setting type is shown as the second option, the same as
            ' InitRtfByDefault.
            Case Else
                Me.rd2.Checked = True
        End Select
        Me.IsFilled = True
    End Sub
    Public Sub GetData(ByVal Settings As RtfTextSettings)
        Settings.DefaultFontName = Me.comboFont.Text
        ' Val treats only a dot as the decimal separator, so commas are replaced first; for
        ' example "10,5" becomes 10.5, and text that does not start with a number gives 0.
        Settings.DefaultFontSize = Val(Me.comboFontSize.Text.Replace(",", "."))
        ' If no radio button is checked, DefaultSettingType keeps its previous value.
        If Me.rd1.Checked = True Then
            Settings.DefaultSettingType = RtfTextSettings.DefaultSettingTypes.ByHand
        ElseIf Me.rd2.Checked = True Then
            Settings.DefaultSettingType = RtfTextSettings.DefaultSettingTypes.InitRtfByDefault
        ElseIf Me.rd3.Checked = True Then
            Settings.DefaultSettingType = RtfTextSettings.DefaultSettingTypes.FixedRtfAlways
        End If
    End Sub

    Private Sub bCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bCancel.Click

    End Sub

    Private Sub bOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub comboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboFontSize.SelectedIndexChanged
        If Me.IsFilled = True Then
            ' Copies the chosen size into the inner ComboBoxEx text, and writes it only when the
            ' two texts differ.
            If Me.comboFontSize.ComboBoxEx.Text <> comboFontSize.Text Then
                Me.comboFontSize.ComboBoxEx.Text = comboFontSize.Text
            End If
            Me.comboFontSize.DisplayMember = Me.comboFontSize.Text
        End If
    End Sub
End Class
End Namespace
