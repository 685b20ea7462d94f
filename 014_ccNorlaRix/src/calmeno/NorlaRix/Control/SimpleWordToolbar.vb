' Provides a toolbar for a SimpleWordEditor with buttons to edit its content in a modal Word
' editor dialog, to copy and paste plain text, to clear it, and to copy translations line by line.
' Fill must run before any button is used, because it sets the WordEditor field that the handlers
' use and hooks its AfterValueChange event. A ClipBoard watcher exists only while the plain
' copy/paste buttons are shown, and it keeps the paste button's enabled state current.
' CopyLanguageButton turns lines of the form "Language: text" in the editor value into a dropdown
' of copy items.
Imports cc.NorlaRix
Imports cc.NorlaRix.Control
Imports NorlaRix.System.Conversions
Imports NorlaRix.Build.Translation
Imports NorlaRix.System
Imports TXTextControl
Imports DevComponents.DotNetBar


Namespace Global.cc.NorlaRix.Control
Public Class SimpleWordToolbar

	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

	End Sub


	''' <summary>
	''' Set by Fill; ShowWordEditor reads its Name and font-setting flags to configure the dialog.
	''' </summary>
	Private Context As SimpleWordEditorContext

#Region "Methoden"
	'########################################################################
	' Anpassen, um neue Eigenschaften zu setzen
	WithEvents Clipboard As NorlaRix.Data.ClipBoard
	''' <summary>
	''' Assigning WordEditor through its WithEvents field hooks AfterValueChange, so the clear and
	''' language buttons start tracking the editor from here on.
	''' </summary>
	Public Shadows Sub Fill(ByVal Context As SimpleWordEditorContext)
		Me.Context = Context
		Me.bWordEditor.Tooltip = "In Word Editor öffnen".Language("Apri in Word Editor", "Open in Word Editor")
		WordEditor = Context.SimpleWordEditor

	End Sub
	Private WithEvents WordEditor As SimpleWordEditor

	''' <summary>
	''' Setting Clipboard to Nothing unhooks AfterClipboardChange before the control is disposed.
	''' </summary>
	Public Sub Quit()
		Me.Clipboard = Nothing
		MyBase.Dispose()
	End Sub

	''' <summary>
	''' Copy is enabled only when the editor has content; the paste state is refreshed only while a
	''' clipboard watcher exists, that is, while the plain buttons are shown.
	''' </summary>
	Public Sub EnableButtons()

		Me.bCopyPlain.Enabled = Not WordEditor.IsEmpty
		If Me.Clipboard IsNot Nothing Then Me.bPastePlain.Enabled = Clipboard.CanPasteText
	End Sub

	''' <summary>
	''' The control's height follows the button bar's height whenever the bar resizes.
	''' </summary>
	Private Sub ButtonBar_Resize(sender As Object, e As EventArgs) Handles ButtonBar.Resize
		Me.Height = ButtonBar.Height
	End Sub
#End Region


	''' <summary>
	''' The button stays disabled while the modal dialog is open, so a second click cannot open
	''' another dialog.
	''' </summary>
	Private Sub bWordEditor_Click(sender As Object, e As EventArgs) Handles bWordEditor.Click
		Me.bWordEditor.Enabled = False
		ShowWordEditor()
		Me.bWordEditor.Enabled = True
	End Sub
	''' <summary>
	''' Copies the settings, the content and the caret position into a new dialog and shows it
	''' modally over the editor's parent form. The text and position are copied back only on OK, and
	''' DoAfterValueChange then notifies listeners, including this toolbar's own handler. For
	''' example, a context named "Notes" gives the dialog the name "NotesSimple".
	''' </summary>
	Public Sub ShowWordEditor()
		[Do].CursorWait("ME")
		Dim EditForm As New WordEditorForm
		EditForm.Context.Name = Context.Name & "Simple"
		EditForm.Context.Text = "Word Editor"
		EditForm.Context.IsShowSaveButton = True
		EditForm.Context.IsShowFontSettingButtons = Context.IsShowFontSettingButtons
		EditForm.Context.IsExtendedFontSetting = Context.IsExtendedFontSetting
		EditForm.Fill()
		EditForm.WordEditor.TXTextValue = WordEditor.TXTextValue
		EditForm.WordEditor.TextInputPosition = WordEditor.TextInputPosition

		If EditForm.ShowDialog(WordEditor.ParentForm) = System.Windows.Forms.DialogResult.OK Then
			WordEditor.TXTextValue = EditForm.WordEditor.TXTextValue
			WordEditor.TextInputPosition = EditForm.WordEditor.TextInputPosition
			WordEditor.DoAfterValueChange()
		End If
		' Runs on both OK and Cancel, before the wait cursor is reset and focus returns to the
		' editor.
		EditForm.Quit()
		[Do].CursorReset("ME")
		WordEditor.TextControl.Focus()

	End Sub

	Private Sub bClear_Click(sender As Object, e As EventArgs) Handles bClear.Click
		WordEditor.Clear()
		WordEditor.TextControl.Focus()
	End Sub

	''' <summary>
	''' Keeps the paste button in step with clipboard changes while the watcher exists.
	''' </summary>
	Private Sub Clipboard_AfterClipboardChange(sender As Object, e As NorlaRix.Data.ClipBoardEventArgs) Handles Clipboard.AfterClipboardChange
		Me.bPastePlain.Enabled = e.CanPasteText
	End Sub
	''' <summary>
	''' Copies the selection, or the whole plain text when nothing is selected. Clipboard errors are
	''' shown through [Do].Msg instead of propagating, and focus returns to the editor either way.
	''' </summary>
	Private Sub bCopyPlain_Click(sender As Object, e As EventArgs) Handles bCopyPlain.Click
		Try
			Dim Text As String = WordEditor.TextControl.Selection.Text
			If Text = String.Empty Then Text = WordEditor.TxtValue
			Global.cc.NorlaRix.My.Computer.Clipboard.SetText(Text)
			EnableButtons()
		Catch ex As Exception
			[Do].Msg("Clipboard", ex)
		End Try
		WordEditor.TextControl.Focus()
	End Sub
	Private Sub bPastePlain_Click(sender As Object, e As EventArgs) Handles bPastePlain.Click
		' Pastes only the Text clipboard format, so any formatting on the clipboard is dropped.
		WordEditor.TextControl.Paste(TXTextControl.ClipboardFormat.Text)
		WordEditor.TextControl.Focus()
	End Sub


	Private Sub WordEditor_AfterValueChange(sender As Object, e As EventArgs) Handles WordEditor.AfterValueChange
		' The language dropdown is rebuilt only while its button is shown; the clear button's
		' state follows the editor's emptiness.
		If IsShowCopyLanguageButton Then Me.bCopyLanguage.SetData(WordEditor.TxtValue)
		Me.bClear.Enabled = Not WordEditor.IsEmpty
	End Sub


	Dim mIsShowCopyLanguageButton As Boolean = False
	<System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")>
	Public Property IsShowCopyLanguageButton As Boolean
		Get
			Return mIsShowCopyLanguageButton
		End Get
		Set(value As Boolean)
			' Unchanged values return early, so visibility is not touched again.
			If mIsShowCopyLanguageButton = value Then Exit Property
			mIsShowCopyLanguageButton = value
			Me.bCopyLanguage.Visible = value
		End Set
	End Property

	Dim mIsShowCopyPastePlainButtons As Boolean = False
	<System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")>
	Public Property IsShowCopyPastePlainButtons As Boolean
		Get
			Return mIsShowCopyPastePlainButtons
		End Get
		Set(value As Boolean)
			' Each switch to True creates a new clipboard watcher and each switch to False drops
			' it; the early exit stops a second watcher from being created.
			If mIsShowCopyPastePlainButtons = value Then Exit Property
			mIsShowCopyPastePlainButtons = value
			Me.bCopyPlain.Visible = value
			Me.bPastePlain.Visible = value
			Me.bClear.Visible = value
			If value Then
				Me.bCopyPlain.Tooltip = cc.My.Texts.Copy & " (" & "unformatiert)".Language("non formattato)", "unformatted)")
				Me.bPastePlain.Tooltip = cc.My.Texts.Paste & " (" & "unformatiert)".Language("non formattato)", "unformatted)")
				Clipboard = New NorlaRix.Data.ClipBoard()
			Else
				Me.Clipboard = Nothing
			End If
		End Set
	End Property

	Dim mIsShowWordEditorButton As Boolean = False
		<System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")>
		Public Property IsShowWordEditorButton As Boolean
		Get
			Return mIsShowWordEditorButton
		End Get
		Set(value As Boolean)
			If mIsShowWordEditorButton = value Then Exit Property
			mIsShowWordEditorButton = value
			Me.bWordEditor.Visible = value
		End Set
	End Property


End Class

''' <summary>
''' Kopierbutton mit weiteren Sprachen
''' </summary>
Public Class CopyLanguageButton
	Inherits DCButtonX

	''' <summary>
	''' Raised by SetData only after at least one language item has been added and the button
	''' enabled.
	''' </summary>
	Public Event AfterActivateLanguages(sender As Object, e As EventArgs)
	Public Sub New()
		Me.Tooltip = "Übersetzungen kopieren".Language("Copiare le traduzioni", "Copy the translations")
	End Sub
	''' <summary>
	''' Disables the button and clears its highlight first. The dropdown is rebuilt only when the
	''' text contains ": "; otherwise the button stays disabled. For example, "Deutsch: Haus" plus
	''' "English: house" on separate lines yields a German item and an English item.
	''' </summary>
	Public Sub SetData(ByVal Text As String)
		If Me.Enabled Then
			Me.Enabled = False
			Me.BackColor = Nothing
		End If
		If Text.Contains(": ") Then
			SubItems.Clear()
			Dim Value As String
			Dim DE As String = AddLanguage(Text, "Deutsch", "Tedesco", "German", Global.cc.NorlaRix.My.Resources.flag_germany24)
			Dim IT As String = AddLanguage(Text, "Italienisch", "Italiano", "Italian", Global.cc.NorlaRix.My.Resources.flag_italy24)
			Dim FR As String = AddLanguage(Text, "Französisch", "Francese", "French", Global.cc.NorlaRix.My.Resources.flag_france24)
			Dim EN As String = AddLanguage(Text, "Englisch", "Inglese", "English", Global.cc.NorlaRix.My.Resources.flag_united_kingdom24)
			AddLanguage(Text, "Spanisch", "Spagnolo", "Spanish", Global.cc.NorlaRix.My.Resources.flag_spain24)
			AddLanguage(Text, "Portugiesisch", "Portoghese", "Portuguese", Global.cc.NorlaRix.My.Resources.flag_portugal24)
			' Only in the developer environment, an extra "MA" item is added whose tag joins the
			' German, Italian and English texts, each with trailing dots trimmed and wrapped in
			' double quotes.
			If NorlaRix.Application.IsDeveloperEnvironment Then
				Value = String.Empty
				Dim p As String = """"
				If DE > String.Empty Then Add.CommaValue(Value, p & [Do].TrimEnd(DE, "."c) & p)
				If IT > String.Empty Then Add.CommaValue(Value, p & [Do].TrimEnd(IT, "."c) & p)
				If EN > String.Empty Then Add.CommaValue(Value, p & [Do].TrimEnd(EN, "."c) & p)
				If Value > String.Empty Then
					Dim AllLanguagesButton As New ButtonItem("MA", "toLanguage")
					Me.SubItems.Add(AllLanguagesButton)
					AllLanguagesButton.BeginGroup = True
					AllLanguagesButton.Tag = Value
					AllLanguagesButton.Image = Global.cc.NorlaRix.My.Resources.Translate24is
					AddHandler AllLanguagesButton.Click, AddressOf bCopyLanguages_Click

				End If
			End If
			' The button is enabled, highlighted and bordered only when at least one item was
			' added.
			If Me.SubItems.Count > 0 Then
				Me.Enabled = True
				Me.BackColor = HighLightColor
				Me.IsBorder = True
				RaiseEvent AfterActivateLanguages(Me, New EventArgs())
			End If
			Me.Invalidate()
		End If
	End Sub
	''' <summary>
	''' Adds a flagged item tagged with the found text, captioned with the name in the UI language,
	''' and returns that text, or an empty string when none was found.
	''' </summary>
	Private Function AddLanguage(ByVal Text As String, ByVal DE As String, ByVal IT As String, ByVal EN As String, ByVal Image As Image) As String
		Dim Value As String
		Value = GetLanguageTextOf(Text, DE, IT, EN)
		If Value > String.Empty Then
			Dim Btn As New DevComponents.DotNetBar.ButtonItem("TT", DE.Language(IT, EN))
			Me.SubItems.Add(Btn)
			Btn.Tag = Value
			Btn.Image = Image
			AddHandler Btn.Click, AddressOf bCopyLanguages_Click
		End If
		Return Value
	End Function
	''' <summary>
	''' Splits on line feeds and returns the rest of the first line that starts with any of the
	''' three names followed by ": ". The +2 skips the colon and the space, so "Italiano: casa"
	''' gives "casa".
	''' </summary>
	Private Function GetLanguageTextOf(ByVal Text As String, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
		GetLanguageTextOf = String.Empty
		Dim s As String() = Text.Split(ControlChars.Lf)
		For Each Value As String In s
			If Value.StartsWith(DE & ": ") Then Return Value.Substring(DE.Length + 2)
			If Value.StartsWith(IT & ": ") Then Return Value.Substring(IT.Length + 2)
			If Value.StartsWith(EN & ": ") Then Return Value.Substring(EN.Length + 2)
		Next
		Return String.Empty
	End Function

	''' <summary>
	''' Background used while the button is active; the field is public, so callers can change it.
	''' </summary>
	Public HighLightColor As Color = Color.Yellow

	''' <summary>
	''' With Ctrl held, the "MA" item copies its tag wrapped as calmeno.To.Language(...); any other
	''' click copies the raw tag.
	''' </summary>
	Private Sub bCopyLanguages_Click(sender As Object, e As EventArgs)
		Dim Btn As ButtonItem = CType(sender, ButtonItem)
		Try

			If Global.cc.NorlaRix.My.Computer.Keyboard.CtrlKeyDown Then
				If Btn.Name = "MA" Then
					Global.cc.NorlaRix.My.Computer.Clipboard.SetText("calmeno.To.Language(" & Btn.Tag & ")")
				Else
					Global.cc.NorlaRix.My.Computer.Clipboard.SetText(Btn.Tag)
				End If
			Else
				Global.cc.NorlaRix.My.Computer.Clipboard.SetText(Btn.Tag)
			End If
		Catch ex As Exception
			[Do].Msg("CopyLanguage", ex)
		End Try
	End Sub

End Class
End Namespace
