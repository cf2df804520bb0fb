Imports AppCore
Imports FirebirdSql.Data.FirebirdClient
Imports melredor

''' <summary>
''' A company database made by the DataSchema engine, with a VAT "not applicable" tax, a branch,
''' two GL accounts, a customer, a supplier, two stock items in two warehouses, a completed
''' jobcard, an unposted invoice, and made-up rows dated before the cut-off (31 Mar 2024) and after it.
''' </summary>
Public Class ArchiveWorld
    Implements IDisposable

    Public Shared ReadOnly CutOff As New Date(2024, 3, 31)
    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "archtest_" & Guid.NewGuid.ToString("N") & ".fdb4")
    Public ReadOnly App As AppClass
    Public CustNo, SupplierNo, AccBank, AccSales As Integer

    Public Sub New()
        EnsureDisplay()
        Dim cs = ArchiveData.ConstringForDB(Path, False)
        Dim sync As New DataSchema.ddSync("test", cs)
        sync.CreateDB()
        sync.Cleanup()
        App = New AppClass("127.0.0.1", Path)
        App.Start()
        Dim ddx = NewContext()
        ddx.runSQL("INSERT INTO C_TAX_SYSTEM (taxsystemno, description) VALUES (1, 'VAT')")
        Dim v As New Common.C_Vattable With {.taxsystemno = 1, .identification = "N", .vatkode = "N", .rate_per = 0, .description = "None"}
        ddx.Save(v)
        For Each t In {"AssetCA", "IncOPSales", GL.Glacctype.CapitalEquity}
            ddx.runSQL("INSERT INTO GLACCTYPE (acctype, description) VALUES (@t, @t)", New With {t})
        Next
        AccBank = NewAccount(ddx, "Bank", "AssetCA", v.vatno)
        AccSales = NewAccount(ddx, "Sales", "IncOPSales", v.vatno)
        Dim br As New Common.C_Branches With {.branch_name = "Main", .warehouseno = 1}
        ddx.Save(br)
        App.siConfig.setConfig("tax.system", "1")
        App.siConfig.setConfig("branch.default", br.branchno.ToString)
        Dim c As New Customer.Dbmaster
        c.Init(ddx)
        c.name = "Customer One"
        c.genDbCode()
        ddx.Save(c)
        CustNo = c.custno
        SupplierNo = 1
        ddx.runSQL("INSERT INTO CRMASTER (creditorno, crcode, nametrading, aktief) VALUES (1, 'SUP1', 'Supplier One', 1)")

        For Each d In {New Date(2024, 1, 10), New Date(2024, 2, 20), New Date(2024, 3, 5), New Date(2024, 5, 15)}
            Dim aj As New GL.Gl_Adjustmentjournal
            aj.Init(ddx)
            For Each acc In {AccBank, AccSales}
                Dim l = aj.addLine()
                l.gldate = d
                l.vattypeno = v.vatno
                l.description = "sale"
                l.glaccno = acc
                If acc = AccBank Then l.debit = d.Month * 100 Else l.credit = d.Month * 100
            Next
            ddx.Save(aj)
            aj.Detail.Save(ddx)
            aj.Process(ddx)
            ddx.runSQL("INSERT INTO DBDETAIL (dbdetailno, custno, dbdate, debit, credit, allocations, branchno, module, description) VALUES (0, @c, @d, @a, 0, 0, @b, 'TST', 'invoice')", New With {.c = CustNo, d, .a = d.Month * 10, .b = br.branchno})
            ddx.runSQL("INSERT INTO CRDETAIL (detailno, creditorno, purdate, debit, credit, branchno, module, description) VALUES (0, 1, @d, 0, @a, @b, 'TST', 'invoice')", New With {d, .a = d.Month * 20, .b = br.branchno})
        Next

        ' Two stock items moving in two warehouses; item 2 ends the cut-off month below zero in
        ' the second one.
        Dim wh2 As New Stock.Stock_Warehouse With {.name = "Second", .branchno = br.branchno}
        ddx.Save(wh2)
        For Each s In {1, 2}
            ddx.runSQL("INSERT INTO STMASTER (stockno, stcode, description1, isactive) VALUES (@s, @c, @c, 1)", New With {s, .c = "ITEM" & s})
            ddx.runSQL("INSERT INTO STOCK_UNIT_PRICE (priceno, stockno, unit_name, unit_quantity) VALUES (@s, @s, 'Each', 1)", New With {s})
            ddx.runSQL("UPDATE STMASTER SET main_unitno = @s WHERE stockno = @s", New With {s})
        Next
        Dim move = Sub(s As Integer, w As Integer, d As Date, q As Decimal, cost As Decimal) ddx.runSQL(
            "INSERT INTO STDETAIL (detailno, stockno, unitno, warehouseno, stdate, qty, costprice, module, branchno, description) VALUES (0, @s, @s, @w, @d, @q, @c, @m, @b, 'movement')",
            New With {s, w, d, q, .c = cost, .m = If(q > 0, "GRV", "INV"), .b = br.branchno})
        move(1, 1, #1/10/2024#, 6, 5)
        move(1, wh2.warehouseno, #2/20/2024#, 4, 10)
        move(1, 1, #3/5/2024#, -3, 7)
        move(1, wh2.warehouseno, #5/15/2024#, 2, 16)
        move(2, 1, #1/10/2024#, 5, 2)
        move(2, wh2.warehouseno, #3/5/2024#, -1, 2)
        move(2, 1, #5/15/2024#, -2, 2)
        ' A completed jobcard from before the cut-off that no later jobcard comes back to.
        ddx.runSQL("INSERT INTO JOBCARD (jobno, completed, datein) VALUES (0, 1, '2024-02-01')")
        ' An unposted invoice from after the cut-off.
        ddx.runSQL("INSERT INTO INV_INVOICE (invoiceno, custno, invoicedate) VALUES (900001, @c, '2024-05-20')", New With {.c = CustNo})
    End Sub

    Private Function NewAccount(ddx As MelreDorContext, name As String, acctype As String, vatno As Integer) As Integer
        Dim a = GL.Glaccount.forName(ddx, name, Nothing, acctype)
        a.vatdefaultno = vatno
        ddx.Save(a)
        Return a.accountno
    End Function

    Public Function NewContext(Optional db As String = Nothing) As MelreDorContext
        Return New MelreDorContext(App, ArchiveData.ConstringForDB(If(db, Path)).ToString)
    End Function

    Public Function Value(sql As String, Optional db As String = Nothing) As Decimal
        Return Convert.ToDecimal(Scalar(sql, db))
    End Function

    Public Function Scalar(sql As String, Optional db As String = Nothing) As Object
        Using c As New FbConnection(ArchiveData.ConstringForDB(If(db, Path)).ToString)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        FbConnection.ClearAllPools()
        For Each f In IO.Directory.GetFiles(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(Path) & "*")
            IO.File.Delete(f)
        Next
    End Sub
End Class

''' <summary>
''' ArchiveForm on the test's thread (FormDriver).
''' </summary>
Public Class ArchiverWindow
    Inherits FormDriver(Of ArchiveForm)

    Public Sub Click(handler As String)
        RunHandler(handler)
    End Sub
End Class
