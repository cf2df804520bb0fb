Imports System.Text.RegularExpressions
Imports Xunit

Public Class EngineTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    <Fact>
    Public Sub CreateDB_MakesTablesKeysSeedDataAndVersion()
        Dim s = _db.Sync
        Assert.True(s.TableExists("DBMARKACTION"))
        Assert.True(CInt(s.getSQLvalue("SELECT COUNT(*) FROM RDB$GENERATORS WHERE RDB$GENERATOR_NAME = 'C_AUDITNO'")) = 1)
        ' Seed rows, including warehouse 1 and the data of steps 20 and 354.
        Assert.Equal(3, CInt(s.getSQLvalue("SELECT COUNT(*) FROM dbmarkaction")))
        Assert.Equal("Main", s.getSQLvalue("SELECT name FROM stock_warehouse WHERE warehouseno = 1"))
        Assert.Equal(500, CInt(s.getSQLvalue("SELECT COUNT(*) FROM core_intrange")))
        Assert.Equal("Invoice", s.getSQLvalue("SELECT description FROM core_seq_start WHERE tblname = 'INV_INVOICE'"))
        Assert.Equal(13, CInt(s.getSQLvalue("SELECT COUNT(*) FROM crrecondescriptions WHERE crrekonno BETWEEN 1 AND 13")))
        ' An insert with key 0, as melredor makes it, gets the next key from the generator.
        Assert.Equal(4, CInt(s.getSQLvalue("INSERT INTO dbmarkaction (actionno, description) VALUES (0, 'x') RETURNING actionno")))
        Assert.Equal(dbversioning.DBversion, s.GetDatabaseVersion())
    End Sub

    <Fact>
    Public Sub StockWarehouseLevels_ValuesTheItemPerWarehouseAsAtTheDate()
        Dim s = _db.Sync
        s.ExecuteSQL("INSERT INTO stmaster (stockno, stcode, description1) VALUES (1, 'BOLT', 'Bolt')")
        s.ExecuteSQL("INSERT INTO stock_unit_price (priceno, stockno, unit_quantity) VALUES (1, 1, 1)")
        s.ExecuteSQL("INSERT INTO stock_unit_price (priceno, stockno, unit_quantity) VALUES (2, 1, 6)")
        s.ExecuteSQL("UPDATE stmaster SET main_unitno = 1 WHERE stockno = 1")
        ' Two boxes of 6 at 30 (5 each) and 12 at 7 average 6; 4 sold leave 20. The receipt after
        ' the date does not count.
        For Each m In {"2, 2, 30, 'GRV', '2024-01-05'", "12, 1, 7, 'GRV', '2024-01-10'", "-4, 1, 6, 'INV', '2024-01-20'", "10, 1, 50, 'GRV', '2024-02-01'"}
            s.ExecuteSQL("INSERT INTO stdetail (detailno, stockno, warehouseno, qty, unitno, costprice, module, stdate) VALUES (0, 1, 1, " & m & ")")
        Next
        Dim r = Assert.Single(s.getSQLvalues("SELECT * FROM stock_warehouse_levels(1, '2024-01-31')"))
        Assert.Equal({1, 1, 1}, {CInt(r("stockno")), CInt(r("warehouseno")), CInt(r("unitno"))})
        Assert.Equal({1D, 20D, 20D, 6D, 120D}, {CDec(r("unit_quantity")), CDec(r("quantity_on_hand")), CDec(r("each_quantity_on_hand")), CDec(r("avgcost")), CDec(r("avgcost_stockvalue"))})
    End Sub

    <Fact>
    Public Sub DatabaseRebuild_RebuildCopiesTheData()
        Dim newPath = TestDatabase.NewPath()
        Try
            Dim r As New DatabaseRebuild With {.FirebirdPort = 55504, .Username = "SYSDBA", .Password = TestDatabase.Password()}
            r.Rebuild(_db.Path, newPath, Nothing)
            Using s As New TestSync(newPath)
                Assert.Equal("Main", s.Sync.getSQLvalue("SELECT name FROM stock_warehouse WHERE warehouseno = 1"))
            End Using
        Finally
            IO.File.Delete(newPath)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseRepair_RepairGivesAWorkingCopy()
        Dim r As New DatabaseRepair With {.Username = "SYSDBA", .Password = TestDatabase.Password()}
        Dim repaired = r.Repair(_db.Path)
        Try
            Using s As New TestSync(repaired)
                Assert.Equal("Main", s.Sync.getSQLvalue("SELECT name FROM stock_warehouse WHERE warehouseno = 1"))
            End Using
        Finally
            IO.File.Delete(repaired)
        End Try
    End Sub

    <Fact>
    Public Sub Step187_KeepsAJobcardNoteLongerThanItsParkingColumn()
        Dim s = _db.Sync
        Dim note = New String("n"c, 300)
        Dim jobno = CInt(s.getSQLvalue("INSERT INTO jobcard (jobno, note1) VALUES (0, '" & note & "') RETURNING jobno"))
        Dim st As New dbversion187(s)
        st.UpBeforeSync()
        s.Sync()
        st.Up()
        Assert.Equal(note, s.getSQLvalue("SELECT note1 FROM jobcard WHERE jobno = " & jobno))
    End Sub

    <Fact>
    Public Sub Step306_GivesCreditorCodesThatDifferOnlyInCaseDistinctCodes()
        Dim s = _db.Sync
        For Each c In {"ABC", "Abd", "abc", "abd"}
            s.ExecuteSQL("INSERT INTO crmaster (creditorno, crcode) VALUES (0, '" & c & "')")
        Next
        Call New dbversion306(s).UpBeforeSync()
        Assert.Equal(4, CInt(s.getSQLvalue("SELECT COUNT(DISTINCT crcode) FROM crmaster WHERE lower(crcode) STARTING WITH 'ab'")))
    End Sub

    <Fact>
    Public Sub Step317_PutsTheInvoiceNumberInTheReferenceOnce()
        Dim s = _db.Sync
        Dim empty = CInt(s.getSQLvalue("INSERT INTO crdetail (detailno, suppinvno) VALUES (0, 'INV1') RETURNING detailno"))
        Dim given = CInt(s.getSQLvalue("INSERT INTO crdetail (detailno, reference, suppinvno) VALUES (0, 'PO7-', 'INV2') RETURNING detailno"))
        Call New dbversion317(s).UpBeforeSync()
        Assert.Equal("INV1", s.getSQLvalue("SELECT reference FROM crdetail WHERE detailno = " & empty))
        Assert.Equal("PO7-INV2", s.getSQLvalue("SELECT reference FROM crdetail WHERE detailno = " & given))
    End Sub

    Private Class TestSync
        Implements IDisposable
        Public ReadOnly Sync As ddSync
        Public Sub New(path As String)
            Sync = New ddSync("test", TestDatabase.ConnectionFor(path))
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Sync.Cleanup()
        End Sub
    End Class
End Class

Public Class UpgradeTests
    <Fact>
    Public Sub Upgrade_RunsPendingStepsInOrderSyncsAndStoresVersion()
        Using db As New TestDatabase
            Dim s = db.Sync
            ' An older database: before step 410, without warehouse 1 and a column.
            s.ExecuteSQL("DELETE FROM stock_warehouse")
            s.ExecuteSQL("ALTER TABLE dbmarkaction DROP description")
            s.ExecuteSQL("UPDATE c_database_info SET dbversion = 409")
            Dim log As New List(Of String)
            AddHandler s.Progress, Sub(p, m)
                                       If Regex.IsMatch(m, "^Up(BeforeSync)? \d+$") Then log.Add(m)
                                   End Sub

            s.Upgrade()

            Assert.Equal({"UpBeforeSync 410", "UpBeforeSync 438", "Up 410", "Up 438"}, log)
            Assert.True(s.ColumnExists("DBMARKACTION", "DESCRIPTION"))
            Assert.Equal("Master Warehouse", s.getSQLvalue("SELECT name FROM stock_warehouse WHERE warehouseno = 1"))
            Assert.Equal(dbversioning.DBversion, s.GetDatabaseVersion())
        End Using
    End Sub
End Class
