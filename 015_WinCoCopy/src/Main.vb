''' <summary>
''' Writes a shared log file and offers a copy run that needs no form.
''' </summary>
Module Main
    Private LogFile As cc.NorlaRix.Data.LogFile
    Public Sub Log(ByVal Text As String)
        ' The log is created on first use, and the old file is deleted so the log covers only this
        ' session.
        If LogFile Is Nothing Then
            cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "LICENSE-KEY"
            LogFile = New cc.NorlaRix.Data.LogFile("AutoCopy.Log", cc.NorlaRix.Data.LogFile.LogFileTypes.LogText)
            LogFile.Delete()
        End If
        LogFile.Log(Text)
    End Sub
    ''' <summary>
    ''' Copies without the dialog, so no list, settings or WinCo check is involved.
    ''' </summary>
    Public Sub RunAutoCopy()
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "LICENSE-KEY"
        Dim AutoCopy As New AutoCopy
        AutoCopy.CopyFiles()
    End Sub
End Module
