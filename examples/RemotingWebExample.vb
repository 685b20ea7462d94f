Imports cc.NorlaRix.Remoting.Web
Imports U = cc.NorlaRix.Remoting.JALMETO.Update

''' <summary>
''' 012: syncs a folder with a folder of the file-exchange web service at a URL (websync url appid user
''' password serverfolder folder up|down): up sends the files (and sub-folders) that the service lacks or
''' holds in another version, down loads the service's files that the folder lacks.
''' </summary>
Module RemotingWebExample

    Function Sync(Args As String()) As Integer
        If Args.Length < 7 Then
            Console.WriteLine("usage: websync url appid user password serverfolder folder up|down")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        Dim WS As New U.NorlaRixJALMETOUpdate With {.Url = Args(0)}
        Dim Client As New WebClient(Of U.WebFileId, U.WebFile)(WS.Url, Args(1), Args(2), Args(3))
        AddHandler Client.BeforeFileTransfer, Sub(s, e) Console.WriteLine(e.Text)
        If Not Client.Authenticate(WS) Then
            Console.WriteLine("login refused")
            Return 1
        End If
        Dim Up = Args(6).Equals("up", StringComparison.OrdinalIgnoreCase)
        Dim Done = Client.SyncDir(Args(4), New cc.NorlaRix.Data.Dir(IO.Path.GetFullPath(Args(5))), Not Up, True, False, False)
        Client.LogOff()
        Console.WriteLine(If(Up, If(Done, "sent", "not sent"), If(Done, "loaded", "nothing to load")))
        Return If(Done OrElse Not Up, 0, 1)
    End Function

End Module
