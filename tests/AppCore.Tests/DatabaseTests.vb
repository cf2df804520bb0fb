Imports Xunit

''' <summary>
''' AppCore over a company database made by the DataSchema engine: the application object,
''' BasicDBData and the settings store.
''' </summary>
Public Class DatabaseTests
    Implements IClassFixture(Of TestDb)

    Private ReadOnly _t As TestDb

    Public Sub New(t As TestDb)
        _t = t
    End Sub

    <Fact>
    Public Sub StartedAppIsTrialAndLogsInWithTheEmployeeCredentials()
        Assert.True(_t.App.siLicense.IsTrialLicense)
        Dim db = _t.Db()
        db.runSQL("INSERT INTO c_security_group (secgroupno, description) VALUES (7, 'all')")
        db.runSQL("INSERT INTO employees (empno, empcode, passw, aktief, securitygroupno) VALUES (41, 'ANNA', 'pw', 1, 7)")
        db.runSQL("INSERT INTO employees (empno, empcode, passw, aktief, securitygroupno) VALUES (42, 'BEN', 'pw', 0, 7)")
        db.runSQL("INSERT INTO employees (empno, empcode, passw, aktief, securitygroupno) VALUES (43, 'CARL', @p, 1, 7)", New With {.p = Utils.HashPassword("pw")})

        Assert.Equal("Password incorrect", Assert.Throws(Of Exception)(Sub() _t.App.Login("anna", "nope")).Message)
        Assert.Equal("User not active", Assert.Throws(Of Exception)(Sub() _t.App.Login("42", "pw")).Message)
        ' A password kept as its salted hash is checked against that hash.
        Assert.Equal("Password incorrect", Assert.Throws(Of Exception)(Sub() _t.App.Login("carl", "nope")).Message)
        _t.App.Login("carl", "pw")
        Assert.Equal(43, _t.App.UserLoggedInNo)
        _t.App.Login("anna", "pw")
        Assert.Equal(41, _t.App.UserLoggedInNo)
        Assert.Equal(1, db.getSQLvalue(Of Integer)("SELECT is_loggedin FROM c_computerclients WHERE machineno = @m", New With {.m = _t.App.machineno}))
        _t.App.Logout(Nothing)
        Assert.Equal(0, _t.App.UserLoggedInNo)
        Assert.Equal(0, db.getSQLvalue(Of Integer)("SELECT is_loggedin FROM c_computerclients WHERE machineno = @m", New With {.m = _t.App.machineno}))
    End Sub

    <Fact>
    Public Sub AppRefusesADatabaseOfAnotherVersion()
        _t.Db().runSQL("UPDATE c_database_info SET dbversion = 3")
        Try
            Dim other As New AppClass("127.0.0.1", _t.Path)
            Assert.Contains("version 3", Assert.ThrowsAny(Of Exception)(Sub() other.Start()).Message)
        Finally
            _t.Db().runSQL("UPDATE c_database_info SET dbversion = @v", New With {.v = DataSchema.dbversioning.DBversion})
        End Try
    End Sub

    <Fact>
    Public Sub BasicDBDataRunsParameterisedSqlAndTransactions()
        Dim db = _t.Db()
        db.runSQL("INSERT INTO c_title (titleno, title) VALUES (@no, @d)", New With {.no = 901, .d = "Dr"})
        Dim rows = db.getSQLvalues("SELECT titleno, title FROM c_title WHERE titleno = @no", New Dictionary(Of String, Object) From {{"no", 901}})
        Assert.Equal("Dr", rows.Single()("title"))
        Assert.True(db.Exists("c_title", "titleno", 901))

        db.BeginTransaction()
        db.runSQL("DELETE FROM c_title WHERE titleno = 901")
        db.RollbackTransaction()
        Assert.Equal(1, db.getSQLvalue(Of Integer)("SELECT count(*) FROM c_title WHERE titleno = 901"))
        Assert.Equal(2, db.GetMayorDatabaseVersion())
    End Sub

    <Fact>
    Public Sub SettingsStoreKeepsTypedValues()
        Dim cfg = _t.App.siConfig
        Assert.Equal(25, cfg.getConfigInt("email.smtp.port"))
        cfg.setConfig("email.smtp.port", "2525")
        cfg.ClearCache()
        Assert.Equal(2525, cfg.getConfigInt("email.smtp.port"))
        Assert.Equal("2525", _t.Db().getSQLvalue("SELECT cvalue FROM c_config WHERE ckey = 'email.smtp.port'"))
        Assert.ThrowsAny(Of Exception)(Sub() cfg.setConfig("email.smtp.port", "many"))
        Assert.Equal(2525, cfg.getConfigInt("email.smtp.port"))

        cfg.setConfig("invoice.report.cash.copies", "3")
        Assert.Equal(3, cfg.getConfigInt("invoice.report.cash.copies"))
        Assert.Null(_t.Db().getSQLvalue("SELECT cvalue FROM c_config WHERE ckey = 'invoice.report.cash.copies'"))
    End Sub

    <Fact>
    Public Sub PostDateMustLieWithinTheLedgerLimits()
        Dim cfg = _t.App.siConfig
        cfg.GL_NotPost_Before = New Date(2024, 3, 31)
        Try
            Assert.Equal(New Date(2024, 3, 31), cfg.GL_NotPost_Before)
            Assert.Null(cfg.isValidPostDate(New Date(2024, 3, 31, 10, 0, 0)))
            Assert.StartsWith("Not allowed to post before this date", cfg.isValidPostDate(New Date(2024, 3, 30)))
            Assert.StartsWith("Not allowed to post after this date", cfg.isValidPostDate(New Date(2050, 1, 2)))
        Finally
            cfg.GL_NotPost_Before = New Date(2001, 1, 1)
        End Try
    End Sub

End Class
