''' <summary>
''' 007: a window hosting the AI text assistant (AITextControl). Input: [chat server base URL] [key]
''' [seconds]; the URL and the key become the assistant's settings (also set in its settings
''' dialog); with seconds its windows (also the licence check's message) close by themselves.
''' Closing saves profiles, chat and history.
''' </summary>
Module AIExample

    Function Run(Args As String()) As Integer
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If cc.NorlaRix.Application.Name = "" Then cc.NorlaRix.Application.Name = "NorlaRixExamples"
        Dim Host As New System.Windows.Forms.Form With {.Size = New Drawing.Size(1280, 940), .Text = "007 AI Master"}
        Dim AI As New cc.NorlaRix.Control.AITextControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(AI)
        If Args.Length > 0 Then cc.NorlaRix.AI.OpenAi.BaseUrl = Args(0)
        If Args.Length > 1 Then cc.NorlaRix.AI.OpenAi.ApiKey(AI.Context) = Args(1)
        If Args.Length > 2 Then
            Dim Timer As New Timer With {.Interval = CInt(Args(2)) * 1000}
            AddHandler Timer.Tick, Sub()
                                       For Each F As System.Windows.Forms.Form In Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList
                                           F.Close()
                                       Next
                                   End Sub
            Timer.Start()
        End If
        AI.Fill()
        AddHandler Host.FormClosing, Sub() AI.Quit()
        Application.Run(Host)
        Return 0
    End Function

End Module
