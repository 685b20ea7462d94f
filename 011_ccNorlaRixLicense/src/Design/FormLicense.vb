' Dialog that shows a licensing file, which the user can save to the desktop, attach to a new
' email or read alongside the privacy form. SetData stores the data in Registration, and the save
' and mail handlers read its File, so SetData has to run before either button is used.
' IsShowLicense only forwards to the embedded editor.
Imports cc.NorlaRix.Remoting.Master
Imports cc.NorlaRix.License.Server


Namespace Design
Public Class FormLicense
    Dim Registration As LicensingFileData

    Public Sub Fill()
        Me.Text = cc.To.Language("Lizenz", "Licenza d'uso", "License")

        Me.bSave.Text = cc.To.Language("Als Datei auf Datenträger speichern", "Salva come file su Disco", "Save as file to Disk")
        Me.bMail.Text = cc.To.Language("Als Datei an eine Email anhängen", "Attaccare il file a una Mail", "Attach the file to an Email")
        Me.bPrivacy.Text = cc.To.Language("Informationen zur Privacy", "Informazione sulla Privacy", "Privacy statement")
        Me.bCancel.Text = cc.To.Language("Abbrechen", "Annulla", "Cancel")

        Me.EditLicense1.Fill()
        Me.BackColor = Color.White
        Me.EditLicense1.BackColor = SystemColors.Window
    End Sub

    Public Sub SetData(ByVal Value As LicensingFileData)
        Me.Registration = Value
        ' Fill has to come before SetData, because Fill overwrites Me.Text and would drop the
        ' customer name appended here.
        Me.Text = Me.Text & " - " & Value.Customer.Name
        Me.EditLicense1.SetData(Value)
    End Sub

    Public Property IsShowLicense() As Boolean
        Get
            Return Me.EditLicense1.IsShowLicense
        End Get
        Set(ByVal value As Boolean)
            Me.EditLicense1.IsShowLicense = value
        End Set
    End Property

    Private Sub Save_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSave.Click
        Dim D As Data.Dir = Data.Dir.SpecialDirs.DesktopDirectory
        Dim f As Data.File = Registration.File
        ' The copy keeps the file's own name on the desktop, and the folder is opened only when
        ' SaveAs reports Done.
        If f.SaveAs(D.File(f.Name), "").Done Then D.Show()
    End Sub

    Private Sub bMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bMail.Click
        Dim F As Data.File = Registration.File
        ' The subject is the word for registration plus the application name, the body is empty,
        ' and the licensing file is attached.
        MailMaster.OpenStandardEmail("info@licensing.example", cc.To.Language("Registrierung", "Registrazione", "Registration") & " " & My.Master.Licenser.Application.Name, "", F)
    End Sub

    Private Sub bPrivacy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPrivacy.Click
        Dim F As New FormPrivacy
        F.Fill()
        F.ShowDialog()
    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
