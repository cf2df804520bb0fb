Imports Xunit

Public Class ServerClassesTests

    <Fact>
    Public Sub ReplaceHostnameOnShallowCopy_RewritesHostsAndLeavesOriginal()
        Dim si As New ServerInfo
        si._replacehostname("backendhost")
        si.server_url_restws = "http://backendhost:55503"
        si.server_url_pub = "tcp://backendhost:55501"

        Dim sv = si.ShallowCopy
        sv._replacehostname("127.0.0.1")

        Assert.Equal("127.0.0.1", sv.server_hostname)
        Assert.Equal("127.0.0.1", sv.server_firebird)
        Assert.Equal("http://127.0.0.1:55503", sv.server_url_restws)
        Assert.Equal("tcp://127.0.0.1:55501", sv.server_url_pub)
        Assert.Equal("http://backendhost:55503", si.server_url_restws)
        Assert.Equal("backendhost", si.server_hostname)
    End Sub

    <Fact>
    Public Sub DatabaseCountForLicensing_LeavesOutDemo()
        Dim si As New ServerInfo
        si.databases.Add(New ServerDatabase("demo", "Demo", "/db/demo.fdb"))
        si.databases.Add(New ServerDatabase("shop", "Shop", "/db/shop.fdb"))
        si.databases.Add(New ServerDatabase("acme", "Acme", "/db/acme.fdb"))

        Assert.Equal(2, si.DatabaseCountForLicensing)
    End Sub

    <Fact>
    Public Sub IsValid_NeedsNameAndPath()
        Dim db As New ServerDatabase("shop", "Shop", "/db/shop.fdb")
        Assert.True(db.IsValid)

        db.DatabasePath = ""
        Assert.False(db.IsValid)
        Assert.False(New ServerDatabase With {.DatabasePath = "/db/x.fdb"}.IsValid)
    End Sub

    <Fact>
    Public Sub Copy_KeepsIDAndFieldsAndIsIndependent()
        Dim db As New ServerDatabase("shop", "Shop", "/db/shop.fdb")
        db.BackupEnabled = False
        db.CurrentAuditNo = 151
        db.TransactionBacklog = 7

        Dim c = db.Copy
        c.DatabasePath = "/tmp/copy.fdb"

        Assert.Equal(db.ID, c.ID)
        Assert.Equal("shop", c.DatabaseName)
        Assert.False(c.BackupEnabled)
        Assert.Equal(151L, c.CurrentAuditNo)
        Assert.Equal(7, c.TransactionBacklog)
        Assert.Equal("/db/shop.fdb", db.DatabasePath)
    End Sub
End Class
