' Lets the user pick German, Italian or English with three radio buttons and choose whether to use
' own translations. Fill loads captions and the current application language. SelectedLanguage
' then reflects the buttons, SetApplicationLanguage writes the choice to Current, and
' DoRestartMessage compares it with the language given to SetData. User clicks set IsChanged and
' raise AfterValueChanged, while changes made through the SelectedLanguage setter do not.
Imports cc.NorlaRix

Namespace World
Public Class LanguageEditor

  Public Sub Fill()
    Me.Text = LanguageId.DefaultText
    Me.LabelWindows.Text = [To].Language("Windows Sprache", "Lingua del Windows", "Windows Language") & ": " & System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName & "/" & System.Globalization.CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName
    SetData(NorlaRix.Application.LanguageId)
    chOwnDictionary.Visible = IsSupportsDictionary
    chOwnDictionary.Text = [To].Language("Eigene Übersetzung verwenden", "Usare propria traduzione", "Use own translations")
  End Sub

  Public Sub SetData(Value As LanguageIds)
    ' mValue keeps the starting language that DoRestartMessage compares against.
    mValue = Value
    SelectedLanguage = Value
  End Sub

  Private OnSet As Boolean
  Private mFallback As LanguageIds = LanguageIds.English
  Public IsSupportsDictionary As Boolean = False
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Property SelectedLanguage As LanguageIds
    Get
      ' A language the buttons cannot show reads back as set until the user picks one; otherwise
      ' English is the fallback, so a state with no button checked reads as English.
      If rdDE.Checked Then
        Return LanguageIds.German
      ElseIf rdIT.Checked Then
        Return LanguageIds.Italian
      Else
        Return mFallback
      End If
    End Get
    Set(value As LanguageIds)
      ' OnSet makes the CheckedChanged handler ignore the button changes made below.
      OnSet = True
      mFallback = value
      Select Case value
        Case LanguageIds.German
          rdDE.Checked = True
        Case LanguageIds.Italian
          rdIT.Checked = True
        Case Else
          rdEN.Checked = True
      End Select
      OnSet = False
    End Set
  End Property
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Property IsUseOwnDictionary As Boolean
    Get
      Return chOwnDictionary.Checked
    End Get
    Set(value As Boolean)
      chOwnDictionary.Checked = value
    End Set
  End Property
  Private mValue As LanguageIds
  Public IsChanged As Boolean

  Public Sub Quit()
    Me.Dispose()
  End Sub

  Public Sub SetApplicationLanguage()
    Current.LanguageId = SelectedLanguage
  End Sub

  Public Sub DoRestartMessage()
    ' Worked case: opened with French, rdEN is checked but SelectedLanguage reads French, so no
    ' message appears; if the user clicks Italian and then English, the fallback becomes English
    ' and the message shows.
    If mValue <> SelectedLanguage Then [Do].Msg(
      [To].Language("Die Anwendung muss neu gestartet werden",
                  "Deve riavviare l'applicazione",
                  "You need to reopen the application"))
  End Sub

  Public Event AfterValueChanged(Sender As Object, e As EventArgs)

  Private Sub rDeu_CheckedChanged(sender As Object, e As EventArgs) Handles rdEN.CheckedChanged,
    rdIT.CheckedChanged, rdDE.CheckedChanged
    If OnSet Then Exit Sub
    IsChanged = True
    ' After a user click the value passed to the setter no longer counts, so a checked English
    ' button reads as English.
    mFallback = LanguageIds.English
    RaiseEvent AfterValueChanged(Me, e)
  End Sub

  Private Sub chOwnDictionary_CheckedChanged(sender As Object, e As EventArgs) Handles chOwnDictionary.CheckedChanged
    ' Passes the checked state to [Get].Font to rebuild the checkbox font.
    chOwnDictionary.Font = [Get].Font(chOwnDictionary.Font, chOwnDictionary.Checked)
  End Sub

End Class
End Namespace
