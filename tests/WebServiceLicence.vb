''' <summary>
''' The tests' start of 012's web service in tools/servers.sh's web root (an HttpModule of its Web.config):
''' the tests run the service behind the core's licence check with the developer key, the way the other
''' tests do in their own process. Without it the service's own start (WebService.New, "YOUR-LICENSE-KEY")
''' refuses every login: "Missing developer license".
''' </summary>
Public Class WebServiceLicence
    Implements System.Web.IHttpModule

    Public Sub Init(Application As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        cc.NorlaRix.Data.Licenser.Validate()
    End Sub

    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
    End Sub

End Class
