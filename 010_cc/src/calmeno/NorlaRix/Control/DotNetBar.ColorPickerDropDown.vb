' Supplies German texts for the color picker drop-down and its dialog by hooking a shared
' localization event of the DotNetBar library. The constructor subscribes LocalizeStrings to that
' event and ties the unsubscription to the control's Disposed event, so each live instance answers
' the library's requests. LocalizeStrings maps each known key to a text and, when that text is
' non-empty, writes it into the event arguments and marks them handled.
Imports cc.NorlaRix

Namespace cc.NorlaRix.Control
Public Class ColorPickerDropDown

    Public Sub New()

        InitializeComponent()

        ' The event is Shared, so it holds a delegate that references this instance. While the
        ' handler is attached, the instance stays reachable, and every instance's handler runs on
        ' each raise.
        AddHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeStrings
        ' Removing the handler on Disposed releases this instance from the shared event, balancing
        ' the AddHandler above.
        AddHandler Me.Disposed, AddressOf DetachLocalizeStrings
    End Sub

    Private Sub DetachLocalizeStrings(ByVal sender As Object, ByVal e As EventArgs)
        ' AddressOf on the same method of the same instance yields an equal delegate, so this
        ' removes exactly the handler added in the constructor.
        RemoveHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeStrings
    End Sub

    Private Sub LocalizeStrings(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.LocalizeEventArgs)
        ' Debug.Print is compiled only into debug builds, so this trace of incoming requests is
        ' absent from release builds.
        Debug.Print(e.Handled & ", " & e.Key & ", " & e.LocalizedValue)
        ' For any other language the arguments are left untouched, so the values already in them
        ' stay.
        If Application.LanguageId <> World.LanguageIds.German Then Return
        Dim LocalizationString As String = ""
        Select Case e.Key
            Case "colorpicker_themecolorslabel"
                LocalizationString = [To].Language("Designfarben", "Colori tema", "")
                '-----------------------------------------------
            Case "colorpicker_standardcolorslabel"
                LocalizationString = [To].Language("Standardfarben", "Colori standard", "")
                '-----------------------------------------------
            Case "colorpicker_morecolors"
                LocalizationString = [To].Language("Weitere Farben..", "Altri colori..", "")
                '-----------------------------------------------
            Case "colorpickerdialog_okbutton"
                LocalizationString = [To].Language("OK", "OK", "")
                '-----------------------------------------------
            Case "colorpickerdialog_cancelbutton"
                LocalizationString = [To].Language("Abbrechen", "Annulla", "")
                '-----------------------------------------------
            Case "colorpickerdialog_newcolorlabel"
                LocalizationString = [To].Language("Neu", "Nuovo", "")
                '-----------------------------------------------
            Case "colorpickerdialog_currentcolorlabel"
                LocalizationString = [To].Language("Aktuell", "Corrente", "")
                '-----------------------------------------------
            Case "colorpickerdialog_standardcolorslabel", "colorpickerdialog_customcolorslabel"
                LocalizationString = [To].Language("Farben:", "Colori:", "")
                '-----------------------------------------------
            Case "colorpickerdialog_greenlabel"
                ' The colon is appended after the call, so it follows whatever text the call
                ' returns.
                LocalizationString = [To].Language("Grün", "Verde", "") & ":"
                '-----------------------------------------------
            Case "colorpickerdialog_bluelabel"
                LocalizationString = [To].Language("Blau", "Blu", "") & ":"
                '-----------------------------------------------
            Case "colorpickerdialog_redlabel"
                LocalizationString = [To].Language("Rot", "Rosso", "") & ":"
                '-----------------------------------------------
            Case "colorpickerdialog_tabstandard"
                LocalizationString = [To].Language("Standard", "Standard", "")
                '-----------------------------------------------
            Case "colorpickerdialog_tabcustom"
                LocalizationString = [To].Language("Benutzerdefiniert", "Personalizzati", "")
                '-----------------------------------------------
            Case "colorpickerdialog_caption"
                LocalizationString = [To].Language("Farben", "Colori", "")
                '-----------------------------------------------
            Case "colorpickerdialog_colormodellabel"
                LocalizationString = [To].Language("Farbmodell:", "Modello colori", "")
                '-----------------------------------------------
            Case "colorpickerdialog_rgblabel"
                LocalizationString = [To].Language("Farben", "Colori", "")
                '-----------------------------------------------
        End Select
        ' Unlisted keys leave the string empty. Only a non-empty result replaces LocalizedValue
        ' and sets Handled; otherwise the arguments keep their incoming values.
        If LocalizationString > "" Then
            e.LocalizedValue = LocalizationString
            e.Handled = True
        End If
    End Sub

End Class
End Namespace
