Imports AppCore
Imports BackendServiceClient

''' <summary>
''' The server's calls to the vendor's licence server (AppCore.LicenseInternet.serverurl). A licence
''' the server hands back is saved like one entered by hand. A refusal throws; the web handlers turn
''' that into a GenericResponse.
''' </summary>
Public Class Licensing
    Private ReadOnly _bo As IBackendObject

    Public Sub New(bo As IBackendObject)
        _bo = bo
    End Sub

    Public Function RenewLicenseViaInternet() As GenericResponse
        Dim lic = LicenseInternet.RenewLicenseViaInternet(_bo.License, _bo.Settings.ServerInfo, True)
        Return SaveIfValid(lic)
    End Function

    Public Function ActivateRetailVersion(request As LicenseRetailRegisterService_Request) As GenericResponse
        Dim ans = Post("/license/retail_register")
        Dim lic = AppCore.License.ForLicenseKey(ans("license_key"))
        Dim rsp = SaveIfValid(lic)
        If rsp.Success Then BackendSettings.UpgradeFromRetail()
        Return rsp
    End Function

    Public Function BuyNow(request As BuyNow_Request) As GenericResponse
        Dim ans = Post("/license/buynow")
        Dim rsp As New GenericResponse
        rsp.Success = True
        rsp.Response = ans("response")
        Return rsp
    End Function

    Private Function SaveIfValid(lic As AppCore.License) As GenericResponse
        Dim rsp As New GenericResponse
        If Not String.IsNullOrEmpty(lic.isNotValidReason) Then
            rsp.Success = False
            rsp.Response = lic.isNotValidReason
            Return rsp
        End If
        _bo.SaveNewLicense(lic.license_code, Nothing)
        rsp.Success = True
        rsp.Response = "OK"
        Return rsp
    End Function

    ''' <summary>
    ''' Posts this server's identity as JSON and reads the JSON object answered.
    ''' </summary>
    Private Function Post(path As String) As Dictionary(Of String, String)
        Dim si = _bo.Settings.ServerInfo
        Dim req As New Dictionary(Of String, Object) From {
            {"serveruid", si.serverUID}, {"clientid", si.ClientID}, {"requestcode", LicenseV1.RequestCode}}
        Dim reply = Utils.WebPost(LicenseInternet.serverurl & path, Newtonsoft.Json.JsonConvert.SerializeObject(req))
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(reply)
    End Function
End Class
