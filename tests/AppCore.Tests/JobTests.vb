Imports Xunit

''' <summary>
''' Telemetry, console tables and customer client IDs.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' TelemetryUrl of install.ini names a loopback port that the backend's tests serve too: run
    ''' under flock /tmp/server.lock.
    ''' </summary>
    <Fact>
    Public Sub TelemetryVersionIsPostedWithoutKeepingTheCallerWaiting()
        Using http As New Net.HttpListener
            http.Prefixes.Add(InstallSettings.GetValue("TelemetryUrl").TrimEnd("/"c) & "/")
            http.Start()
            Dim got = http.GetContextAsync()
            TelemetryWebLogger.LogVersion("-server-", "REQ1", New Date(2024, 2, 9), New Date(2024, 2, 10), "uid-1")
            Assert.True(got.Wait(30000))
            Dim ctx = got.Result
            Dim body = New IO.StreamReader(ctx.Request.InputStream).ReadToEnd()
            ctx.Response.Close()
            Assert.Equal("POST", ctx.Request.HttpMethod)
            Assert.Equal("/telemetry_version", ctx.Request.Url.AbsolutePath)
            Dim data = Newtonsoft.Json.Linq.JObject.Parse(body)
            Assert.Equal("-server-", CStr(data("databasename")))
            Assert.Equal("uid-1", CStr(data("serveruid")))
            Assert.Equal(New Date(2024, 2, 10), CDate(data("server_build_date")))
        End Using
    End Sub

    <Fact>
    Public Sub ConsoleTableAlignsFormatsCutsAndIndentsSections()
        Dim saved = Console.Out
        Dim sw As New IO.StringWriter
        Console.SetOut(sw)
        Try
            Dim tb As New ConsoleTableBuilder("description", "amount")
            tb.setColumnSettings("description", 10, ConsoleTableBuilder.ConsoleTextColumnAlignment.Left, Nothing)
            tb.setColumnSettings("amount", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
            tb.Write("Sales", 1234.5D)
            tb.BeginSection()
            tb.Write("Cost of goods", Nothing)
        Finally
            Console.SetOut(saved)
        End Try
        Dim lines = sw.ToString.Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal("description |   amount | ", lines(1))
        Assert.Equal("Sales      |  1234.50 | ", lines(3))
        Assert.Equal("..Cost of  |          | ", lines(4))
    End Sub

    <Fact>
    Public Sub ClientIDRoundTripsAndAChangedCharacterFailsTheChecksum()
        Dim lic As New License
        Dim id = lic.ClientIDV2FromClientNo(123456)
        Assert.StartsWith("2", id)
        Assert.True(lic.VerifyClientIDV2(id).Valid)
        Assert.Equal(123456, lic.ClientNoFromClientIDV2(id))
        Dim changed = id.Substring(0, 2) & If(id(2) = "Z"c, "Y", "Z") & id.Substring(3)
        Assert.Equal("Checksum Failed", lic.VerifyClientIDV2(changed).Reason)
        Assert.Equal("Unknown Version Prefix", lic.VerifyClientIDV2("3" & id.Substring(1)).Reason)
    End Sub

End Class
