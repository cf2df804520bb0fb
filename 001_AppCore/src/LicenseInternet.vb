Imports BackendServiceClient

''' <summary>
''' Client of the vendor's licence server (003 renews through it, 007 syncs customer licences with
''' it). Its address is LicenseServerUrl in install.ini; runs and tests point it at a loopback
''' stand-in.
''' </summary>
Public Class LicenseInternet

    Public Shared ReadOnly Property serverurl As String
        Get
            Return If(InstallSettings.GetValue("LicenseServerUrl"), "http://license.example")
        End Get
    End Property

    ''' <summary>
    ''' Asks the licence server for this server's current licence and returns it decoded and checked
    ''' like any other; nothing is saved here. A refusal by the server throws.
    ''' </summary>
    Public Shared Function RenewLicenseViaInternet(lic As License, si As ServerInfo, force As Boolean) As License
        Dim req As New Dictionary(Of String, Object) From {
            {"serveruid", si.serverUID}, {"clientid", si.ClientID}, {"requestcode", LicenseV1.RequestCode},
            {"license_key", lic.license_code}, {"force", force}}
        Dim reply = Utils.WebPost(serverurl & "/license/renew", Newtonsoft.Json.JsonConvert.SerializeObject(req))
        Dim ans = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(reply)
        Dim file As String = Nothing
        If ans.TryGetValue("license_file", file) AndAlso Not String.IsNullOrEmpty(file) Then Return License.ForLicenseFile(file)
        Return License.ForLicenseKey(ans("license_key"))
    End Function

End Class
