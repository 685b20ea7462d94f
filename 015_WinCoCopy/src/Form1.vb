' Shows a copy dialog, with Italian or German captions, that lets an AutoCopy object list and copy
' files. The first time the form is activated, it creates the AutoCopy and hands it the form so it
' can fill the labels and list. Copy refuses to start while a WinCo.exe process is running;
' otherwise it runs the copy, confirms with "OK" and closes. While a copy is under way, the Cancel
' button sets the AutoCopy cancel flag instead of closing the form.
Imports cc.Country.Language

Public Class Form1
    Dim AutoCopy As AutoCopy
    ''' <summary>
    ''' Activated fires each time the form regains focus, so this flag limits the setup to the first
    ''' activation.
    ''' </summary>
    Dim Done As Boolean
    Sub New()
        MyBase.New()
        InitializeComponent()
        ' The first Log call creates the log file and deletes the previous one, so each run starts
        ' with a fresh log.
        Log("")
        Log("Beginn")
        Me.FillTexts()
    End Sub
    Private Sub FillTexts()
        ' Only Italian and German are handled here; any other language keeps the designer
        ' captions.
        Select Case cc.NorlaRix.Application.LanguageId
            Case LanguageIds.Italian
                Me.bCopy.Text = "copia"
                Me.CancelButton.Text = "annulla"
                Me.Label1.Text = "Da:"
                Me.Label3.Text = "A:"
                Me.Label2.Text = "Dimensione:"
                Me.Label5.Text = "File:"
                Me.ListView1.Columns(0).Text = "Nome del file"
                Me.ListView1.Columns(1).Text = "Data variazione"
                Me.ListView1.Columns(2).Text = "Dimensione"
            Case LanguageIds.German
                Me.bCopy.Text = "Kopieren"
                Me.CancelButton.Text = "Abbrechen"
                Me.Label1.Text = "Von:"
                Me.Label3.Text = "Nach:"
                Me.Label2.Text = "Größe:"
                Me.Label5.Text = "Datei:"
                Me.ListView1.Columns(0).Text = "Dateiname"
                Me.ListView1.Columns(1).Text = "Änderungsdatum"
                Me.ListView1.Columns(2).Text = "Größe"
        End Select
        Me.bSettings.Text = cc.To.Language("Einstellungen", "Impostazioni", "Settings")
        ' The value labels and the list start empty until AutoCopy fills them.
        Me.Label4.Text = ""
        Me.Label6.Text = ""
        Me.Label7.Text = ""
        Me.Label8.Text = ""
        Me.ListView1.Items.Clear()
    End Sub
    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not Me.Done Then
            Me.Done = True
            ' The license key is set before any library objects are created.
            cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "LICENSE-KEY"
            Log("Actived")
            Me.AutoCopy = New AutoCopy
            Me.AutoCopy.FillMe(Me)
        End If
    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' A copy counts as under way when Copy is disabled, the list has items and no cancel is
        ' pending. In that case the flag is set and the button is disabled so it can't be pressed
        ' twice; in every other case the form closes.
        If Not Me.AutoCopy.Cancel AndAlso Me.bCopy.Enabled = False AndAlso Me.ListView1.Items.Count > 0 Then
            Me.AutoCopy.Cancel = True
            Me.CancelButton.Enabled = False
        Else
            Me.Close()
        End If
    End Sub
    Private Sub Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCopy.Click
        If Me.CheckIfWinCoIsRunning Then
            Me.bCopy.Enabled = False
            ' CopyFiles runs on the UI thread, so the message box and closing wait until it
            ' returns.
            Me.AutoCopy.CopyFiles()
            MsgBox("OK", MsgBoxStyle.OkOnly, Me.Text)
            Me.CancelButton.Enabled = True
            Me.Close()
        End If
    End Sub
    Private Function CheckIfWinCoIsRunning() As Boolean
        Dim Processes As New cc.NorlaRix.Execution.Processes("WinCo.exe")
        If Processes.Count = 0 Then
            Return True
        Else
            ' For languages other than German and Italian, no message is shown, but copying is
            ' still blocked.
            Select Case cc.NorlaRix.Application.LanguageId
                Case LanguageIds.German
                    MsgBox("WinCo ist geöffnet - bitte vorher schließen", MsgBoxStyle.Exclamation, Me.Text)
                Case LanguageIds.Italian
                    MsgBox("Per favore chiudere prima il WinCo", MsgBoxStyle.Exclamation, Me.Text)
            End Select
            Return False
        End If
    End Function
    Private Sub bSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSettings.Click
        Me.AutoCopy.EditSettings()
    End Sub
End Class
