''' <summary>
''' With the $CreateIndex argument, only rebuilds the file index. Otherwise asks the user to confirm
''' in German, then unpacks the software into the application's bin folder under a wait cursor.
''' </summary>
Friend Module MainMod

    Public Sub Main()

        ' The license key is set before any other library call.
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "YOUR_LICENSE_KEY"

        If cc.NorlaRix.Application.Args.ContainsTerm("$CreateIndex") Then
            CreateIndexFile()
            Exit Sub
        End If

        Dim s As String

        s = "Die Software wird in den Ordner 'AI_Master' entpackt. Sie können den Ordner beliebig verschieben. Zum Deinstallieren einfach den Ordner löschen."

        If cc.Do.Msg(s & vbNewLine & vbNewLine & "Fortfahren?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            cc.Do.CursorWait()

            Dim p As New PackCreator
            p.UnPack(cc.NorlaRix.Application.BinDir)

            cc.Do.CursorReset()
        End If

    End Sub

    Public Sub CreateIndexFile()
        Dim c As New IndexCreator
        c.CreateIndexFile()
    End Sub

End Module
