Imports cc.NorlaRix.License

''' <summary>
''' 011: opens the registration wizard or a licence dialog by name, the way a program does through
''' its Design.Licenser. Input: name [seconds] [BaseDir]; with seconds the dialog closes by itself.
''' Names: wizard, register, license, info, edit, login, privacy. The keys are set as the first
''' commit's starts set them (the licence key is a placeholder), so whatever needs the licence Server
''' stops at its check: "Missing developer license".
''' </summary>
Module License011Example

    Function Run(Args As String()) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("usage: Examples license <wizard|register|license|info|edit|login|privacy> [seconds] [BaseDir]")
            Return 1
        End If
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.License.Licenser).LicenseKey = "YOUR-LICENSE-KEY"
        If Args.Length > 2 Then LicenseMaster.BaseDir = New cc.NorlaRix.Data.Dir(Args(2))
        Dim App As New Server.ApplicationData With {.Domain = "NorlaRixExamples", .Id = "Example011", .Name = "License example",
            .LicensingUrl = "http://127.0.0.1:8012/NorlaRix.LicenseService.asmx"}
        App.DaysWithoutLicense = 30
        Dim Licenser As New Design.Licenser(App)
        If Args.Length > 1 Then DCControlsExample.CloseLater(CInt(Args(1)))
        Try
            Select Case Args(0).ToLowerInvariant
                Case "wizard"
                    Console.WriteLine("wizard: " & Licenser.ShowRegistrationWizard().ToString)
                Case "register"
                    Dim F As New Client.FormRequestRegistration
                    F.Fill()
                    Console.WriteLine("register: " & F.ShowDialog().ToString)
                Case "license"
                    Dim F As New Client.FormRequestLicense
                    F.Fill()
                    Console.WriteLine("license: " & F.ShowDialog().ToString)
                Case "info"
                    Licenser.ShowRegistrationInfo()
                Case "edit"
                    Console.WriteLine("edit: " & Licenser.EditRegistration(Licenser.Server.LicensingData).ToString)
                Case "login"
                    Console.WriteLine("seller login: " & Licenser.LoginAsSeller().ToString)
                Case "privacy"
                    Dim F As New Design.FormPrivacy
                    F.Fill()
                    F.ShowDialog()
                Case Else
                    Console.WriteLine("unknown dialog: " & Args(0))
                    Return 1
            End Select
        Catch ex As Exception
            Console.WriteLine("refused: " & ex.Message)
            Return 2
        End Try
        Return 0
    End Function

End Module
