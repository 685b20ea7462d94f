' Drives a modal language picker with three radio buttons for German, Italian and English. Callers
' run Fill first, which translates the captions and uses SetData to preselect the button for the
' application's current language; once the dialog closes, GetData returns the chosen language. On
' OK the choice can be written back to the application language, and a restart notice appears if
' it changed. Cancel leaves the stored value as SetData left it.
Option Explicit On 
Option Strict On

Namespace Country.Language
Public Class LanguageDialog
#Region " Variables "

  ''' <summary>
  ''' When True, OK shows the restart notice, but only if the selection differs from the value last
  ''' passed to SetData.
  ''' </summary>
  Public IsDoRestartMsg As Boolean = True
  ''' <summary>
  ''' When True, OK writes the selection to the application-wide language id; set it to False to
  ''' only read the choice through GetData.
  ''' </summary>
  Public IsSetApplicationLanguage As Boolean = True
  ''' <summary>
  ''' The value GetData returns. SetData sets it, OK replaces it, and Cancel leaves it alone.
  ''' </summary>
  Private Language As LanguageIds
#End Region


  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: LanguageSelect.Fill
  ' Code........: codeLanguageSelectFill
  '-------------------------------------------------------------------------------------------------------------------
  Public Sub Fill()
    Me.Text = [To].Language("Sprache", "Lingua", "Language")
    LabelWindows.Text = [To].Language("Windows Sprache", "Lingua del Windows", "Windows Language") & ": " _
                      & System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName & "/" _
                      & System.Globalization.CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName
    Cancel_Button.Text = [To].Language("Abbrechen", "Annulla", "Cancel")
    ' CType between the two enum types converts by underlying numeric value, so the application's
    ' id must line up numerically with LanguageIds.
    SetData(CType(cc.NorlaRix.Application.LanguageId, LanguageIds))
  End Sub

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: LanguageSelect.SetData
  ' Code........: codeLanguageSelectSetData
  '-------------------------------------------------------------------------------------------------------------------
  Public Sub SetData(ByVal Value As LanguageIds)
    Language = Value
    Select Case Value
      Case LanguageIds.German : RadioButton1.Checked = True
      Case LanguageIds.Italian : RadioButton2.Checked = True
      ' Any other value, such as French, Spanish or Empty, checks the English button, yet Language
      ' keeps the original value until OK is pressed.
      Case Else : RadioButton3.Checked = True
    End Select
  End Sub

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: LanguageSelect.GetData
  ' Code........: codeLanguageSelectGetData
  '-------------------------------------------------------------------------------------------------------------------
  Public Function GetData() As LanguageIds
    Return Language
  End Function

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: LanguageSelect.OK_Click
  ' Code........: codeLanguageSelectOK_Click
  '-------------------------------------------------------------------------------------------------------------------
  Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
    DialogResult = System.Windows.Forms.DialogResult.OK

    Dim newLanguage As LanguageIds
    If RadioButton1.Checked Then
      newLanguage = LanguageIds.German
    ElseIf RadioButton2.Checked Then
      newLanguage = LanguageIds.Italian
    Else
      newLanguage = LanguageIds.English
    End If

    ' The cast converts by numeric value into the application's own enum type.
    If IsSetApplicationLanguage Then cc.NorlaRix.Application.LanguageId = CType(newLanguage, World.LanguageIds)
    Dim IsDiff As Boolean
    ' The comparison must run before Language is overwritten on the next line, or IsDiff would
    ' always be False.
    IsDiff = Language <> newLanguage
    Language = newLanguage
    Hide()

    If IsDoRestartMsg AndAlso IsDiff Then
      [Do].Msg([To].Language("Die Anwendung muss neu gestartet werden", "Devi riavviare l'applicazione", "You need to reopen the application"), MsgBoxStyle.Information, Me.Text)
    End If
    Close()
  End Sub

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: LanguageSelect.Cancel_Click
  ' Code........: codeLanguageSelectCancel_Click
  '-------------------------------------------------------------------------------------------------------------------
  Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
    ' Language is not touched here, so GetData still returns the value that was preselected.
    DialogResult = System.Windows.Forms.DialogResult.Cancel
    Close()
  End Sub

End Class
End Namespace
