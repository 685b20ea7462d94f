Namespace Design
''' <summary>
''' The privacy statement of the registration and licence files (FormLicense's bPrivacy).
''' </summary>
Public Class FormPrivacy

    Sub Fill()
        Me.Icon = My.Resources.LicenseIcon
        Me.Text = [To].Language("Informationen zur Privacy", "Informazione sulla Privacy", "Privacy statement")
        bClose.Text = [To].Language("Schließen", "Chiudi", "Close")
        txPrivacy.Text = [To].Language( _
            "Die Registrierung enthält die Angaben, die Sie im Assistenten eingegeben haben, den Namen des Arbeitsplatzes, das Betriebssystem und verschlüsselte Prüfwerte der Hardware dieses Rechners. " & _
            "Sie dienen nur dazu, Ihnen eine Lizenz für ?1? auszustellen und diese auf diesem Rechner zu prüfen, und werden nicht an Dritte weitergegeben.", _
            "La registrazione contiene i dati immessi nell'assistente, il nome della postazione, il sistema operativo e valori di controllo cifrati dell'hardware di questo computer. " & _
            "Servono solo a rilasciarVi una licenza per ?1? e a verificarla su questo computer e non vengono ceduti a terzi.", _
            "The registration holds the data you entered in the wizard, the workstation's name, the operating system and encrypted check values of this computer's hardware. " & _
            "They serve only to issue your license of ?1? and to check it on this computer, and they are not passed on to third parties.").Replace("?1?", My.Master.Licenser.Application.Name)
    End Sub

End Class
End Namespace
