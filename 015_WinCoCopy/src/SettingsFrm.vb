Public Class SettingsFrm
    ''' <summary>
    ''' Shows the three folders of the ini Bag over Form1. OK writes the edited folders back into
    ''' the Bag, which AutoCopy.EditSettings then saves; Cancel leaves the Bag as it was.
    ''' </summary>
    Public Function Fill(ByVal IniPars As cc.NorlaRix.Data.Bag, ByVal Form1 As Form1) As DialogResult
        Me.Text = cc.To.Language("Einstellungen", "Impostazioni", "Settings")
        Me.txSourceDir.Text = IniPars.Value("SourceDir")
        Me.txTargetDir.Text = IniPars.Value("TargetDir")
        Me.txUpdateDir.Text = IniPars.Value("UpdateDir")
        Dim Result As DialogResult = Me.ShowDialog(Form1)
        If Result = DialogResult.OK Then
            IniPars.Value("SourceDir") = Me.txSourceDir.Text.Trim
            IniPars.Value("TargetDir") = Me.txTargetDir.Text.Trim
            IniPars.Value("UpdateDir") = Me.txUpdateDir.Text.Trim
        End If
        Return Result
    End Function
End Class
