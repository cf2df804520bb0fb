Imports System.Net
Imports System.Threading
Imports BackendServiceClient
Imports ServiceStack.ServiceClient.Web
Imports Xunit

<Collection("server")>
Public Class ServerTests
    Private ReadOnly _f As ServerFixture

    Public Sub New(f As ServerFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub ServerInfo_AnswersWithTheRequestHostAndATrialLicence()
        Dim si = BackendClient.ServerInfo(ServerFixture.Url)
        Assert.Equal("127.0.0.1", si.server_hostname)
        Assert.Equal("tcp://127.0.0.1:55501", si.server_url_pub)
        Assert.Equal("Trial", si.License.Status)
        Assert.False(String.IsNullOrEmpty(si.FirebirdVersion))
    End Sub

    <Fact>
    Public Sub Databases_AttachRetrieveAndTheCompanyLimitOfTheTrial()
        Dim c = _f.Client()
        Try
            Dim db1 = _f.NewDatabase("company1")
            c.DatabaseClient.Attach(db1)
            Assert.Contains(BackendClient.ServerInfo(ServerFixture.Url).databases, Function(d) d.ID = db1.ID)
            Dim live = c.DatabaseClient.Retrieve(db1.ID)
            Assert.Equal("company1", live.DatabaseName)
            Assert.True(live.ActiveUsers >= 0)

            ' The trial licence allows one company.
            Dim db2 = _f.NewDatabase("company2")
            Dim ex = Assert.Throws(Of WebServiceException)(Sub() c.DatabaseClient.Attach(db2))
            Assert.Equal(402, ex.StatusCode)
            Assert.Contains("No more companies allowed", ex.Message)

            c.DatabaseClient.Detach(db1.ID)
            Assert.DoesNotContain(BackendClient.ServerInfo(ServerFixture.Url).databases, Function(d) d.ID = db1.ID)
        Finally
            c.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Task_RunsAndPublishesItsProgress()
        Dim c = _f.Client()
        Try
            Assert.True(ServerFixture.RunTask(c, AddressOf c.DemoTask).complete)
        Finally
            c.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Update_CheckDownloadAndServeTheFiles()
        Dim updates = IO.Path.Combine(_f.Folder, "outside", "update")
        IO.File.WriteAllText(IO.Path.Combine(updates, "version.txt"), "9.0.0.0")
        IO.File.WriteAllText(IO.Path.Combine(updates, "siBackend_Update.exe"), "new backend")
        Dim c = _f.Client()
        Try
            Assert.True(ServerFixture.RunTask(c, AddressOf c.CheckUpdate).complete)
            Assert.True(BackendClient.ServerInfo(ServerFixture.Url).update_available)
            Assert.True(ServerFixture.RunTask(c, AddressOf c.DownloadUpdate).complete)
            Assert.Equal("new backend", New WebClient().DownloadString(ServerFixture.Url & "/update/siBackend_Update.exe"))
        Finally
            c.Stop()
            IO.File.Delete(IO.Path.Combine(BackendSettings.ServerFilePath, "siBackend_Update.exe"))
        End Try
    End Sub

    <Fact>
    Public Sub Task_ForAnUnknownDatabaseIsNotFound()
        Dim c = _f.Client()
        Try
            Dim ex = Assert.Throws(Of WebServiceException)(Sub() c.DatabaseSweep("no-such-database"))
            Assert.Equal(404, ex.StatusCode)
        Finally
            c.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LicenseRenew_TheLicenceServerRefusesAndTheTrialStays()
        Dim c = _f.Client()
        Try
            Dim rsp = c.RenewLicenseViaInternet()
            Assert.False(rsp.Success)
            Assert.Contains("403", rsp.Response)
            Assert.Equal("Trial", BackendClient.ServerInfo(ServerFixture.Url).License.Status)
        Finally
            c.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MobileApp_NeedsAKeyAndAnswersWithOne()
        Dim db = _f.NewDatabase("mobile")
        Dim sync As New DataSchema.ddSync("mobile", _f.Server._backend.Settings.connectionStringBuilderForDatabase(db))
        Dim empno = CInt(sync.getSQLvalue("INSERT INTO employees (empno, empcode, aktief, warehouseno) VALUES (0, 'T1', 1, 1) RETURNING empno"))
        sync.CloseConnection()
        _f.Server._backend.Settings.ServerInfo.databases.Add(db)
        Try
            Dim wc As New WebClient
            wc.Headers("Accept") = "application/json"
            Dim ex = Assert.Throws(Of WebException)(Function() wc.DownloadString(ServerFixture.Url & "/api/v1/app/stocktake"))
            Assert.Equal(HttpStatusCode.Unauthorized, CType(ex.Response, HttpWebResponse).StatusCode)

            ' Login refuses a trial (no AndroidAppLocal module): the test registers its own key.
            Dim keys = _f.Server._webservice.Container.Resolve(Of APIKeyHolder)()
            keys.Register("test-key", db.ID, empno)
            wc.Headers("APIToken") = "test-key"
            Assert.Equal("[]", wc.DownloadString(ServerFixture.Url & "/api/v1/app/stocktake"))
        Finally
            _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
        End Try
    End Sub
End Class
