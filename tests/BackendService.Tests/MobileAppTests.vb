Imports System.Net
Imports Backend.API.v1.dto
Imports melredor.Stock
Imports ServiceStack.Text
Imports Xunit

''' <summary>
''' The /api/v1/app routes of the stock-taking app (JSON) on a company with one item, a stock take
''' with a section, a warehouse transfer and a supplier. Login needs the AndroidAppLocal licence
''' module, which the trial lacks: the test registers its own key in the APIKeyHolder.
''' </summary>
<Collection("server")>
Public Class MobileAppTests
    Private ReadOnly _f As ServerFixture

    Public Sub New(f As ServerFixture)
        _f = f
    End Sub

    Private Shared Function App(Of T)(route As String, Optional body As Object = Nothing) As T
        Dim wc As New WebClient
        wc.Headers("Accept") = "application/json"
        wc.Headers("APIToken") = "app-key"
        Dim url = ServerFixture.Url & "/api/v1/app/" & route
        Try
            If body Is Nothing Then Return JsonSerializer.DeserializeFromString(Of T)(wc.DownloadString(url))
            wc.Headers("Content-Type") = "application/json"
            Return JsonSerializer.DeserializeFromString(Of T)(wc.UploadString(url, JsonSerializer.SerializeToString(body, body.GetType)))
        Catch ex As WebException When ex.Response IsNot Nothing
            Throw New Exception(route & ": " & New IO.StreamReader(ex.Response.GetResponseStream).ReadToEnd, ex)
        End Try
    End Function

    <Fact>
    Public Sub StockTakeSectionsTransfersAndPurchaseOrders()
        Dim db = _f.Register("stockapp")
        Try
            Dim ddx = melredor.Main.newMelreDorContext(_f.Server._backend.ServerLocal, db)
            ddx.BeginSave()
            Dim ts As New melredor.Common.C_Tax_System With {.description = "VAT"}
            ddx.Save(ts)
            ddx.Config.setConfig("tax.system", CStr(ts.taxsystemno))
            For Each k In {"sale", "purchase"}
                Dim vt As New melredor.Common.C_Vattable With {.description = k, .identification = k, .vatkode = k, .rate = 0.15D, .rate_per = 15D, .taxsystemno = ts.taxsystemno}
                ddx.Save(vt)
                ddx.Config.setConfig("stock.newitem.vat." & k, CStr(vt.vatno))
            Next
            Dim br As New melredor.Common.C_Branches With {.branch_name = "Main", .tradingname = "Shop", .warehouseno = 1}
            ddx.Save(br)
            Dim wh2 As New Stock_Warehouse With {.name = "Second", .branchno = br.branchno}
            ddx.Save(wh2)
            Dim grp As New Stgroups With {.description = "Goods"}
            ddx.Save(grp)
            Dim sup As New melredor.Supplier.Crmaster
            sup.Init(ddx)
            sup.nametrading = "Supplier One"
            sup.crcode = "SUP1"
            ddx.Save(sup)
            ddx.EndSave()
            ddx.Config.Branch_Default_No = br.branchno
            Dim empno = CInt(ddx.getSQLvalue("INSERT INTO employees (empno, empcode, aktief, warehouseno, branchno) VALUES (0, 'T1', 1, 1, @b) RETURNING empno", New With {.b = br.branchno}))
            ddx.Application.UserLoggedInNo = empno

            Dim item As New Stmaster
            item.Init(ddx)
            item.stcode = "ITEM1"
            item.barcode = "6001001"
            item.description1 = "Item One"
            item.groupno = grp.groupno
            item.supplierno = sup.creditorno
            item.supplierstno = "S1"
            ddx.BeginSave()
            ddx.Save(item)
            ddx.EndSave()
            Dim take As New Stock_Take
            take.Init(ddx)
            take.description = "Count"
            take.forList(ddx, New List(Of Integer) From {item.stockno})
            Dim sec As New Stock_Take_Section With {.takeno = take.takeno, .description = "Shelf A", ._ddx = ddx}
            ddx.Save(sec)
            Dim wto As New Stock_Wh_Transfer_Order
            wto.Init(ddx)
            wto.receiving_warehouseno = wh2.warehouseno
            ddx.Save(wto)
            ddx.Shutdown()

            _f.Server._webservice.Container.Resolve(Of APIKeyHolder)().Register("app-key", db.ID, empno)
            Assert.Equal("T1", App(Of Employee_Response)("employee/loggedin").EmpCode)

            Dim info = App(Of StockInfo)("stock_info/by/barcode/6001001")
            Assert.Equal("ITEM1", info.ItemCode)

            Dim check = App(Of StockTakeCheckOneResponse)("stocktake/check_one", New StockTakeCheckOneRequest With {.stocktakeno = take.takeno, .barcode = "6001001"})
            Assert.Equal(1D, check.increase_qty)
            App(Of StockTakeCountOne)("stocktake/count_one", New StockTakeCountOne With {.stocktakeno = take.takeno, .stockno = item.stockno, .count = 4})
            Assert.Equal(4D, App(Of StockTakeCheckOneResponse)("stocktake/check_one", New StockTakeCheckOneRequest With {.stocktakeno = take.takeno, .barcode = "6001001"}).count)
            Assert.Equal(take.takeno, App(Of List(Of StockTake))("stocktake").Single.StockTakeNo)

            Assert.Equal("Shelf A", App(Of List(Of StockTakeSection))("stocktake/sectioned/active").Single.description)
            Dim line = App(Of StockTakeSectionCheckOneResponse)("stocktake/sectioned/check_one", New StockTakeSectionCheckOneRequest With {.sectionno = sec.sectionno, .barcode = "6001001"})
            ' Another scanner counted 2 meanwhile: the app's change (0 to 3) is added to it.
            App(Of StockTakeSectionCountOneResponse)("stocktake/sectioned/count_one", New StockTakeSectionCountOneRequest With {.sectiondetailno = line.sectiondetailno, .counted = 2, .previous_count = line.counted})
            Dim merged = App(Of StockTakeSectionCountOneResponse)("stocktake/sectioned/count_one", New StockTakeSectionCountOneRequest With {.sectiondetailno = line.sectiondetailno, .counted = 3, .previous_count = 0})
            Assert.Equal(5D, merged.sectioncountedsumtotal)

            Assert.Equal(wto.orderno, App(Of List(Of WarehouseTransfer))("warehousetransfer/pending").Single.warehousetransferno)
            Dim wline = App(Of WarehouseTransferItem)("warehousetransfer/find_item", New WarehouseTransferItemRequest With {.warehousetransferno = wto.orderno, .barcode = "6001001"})
            wline.quantity_requested = 6
            Assert.Equal(6D, App(Of WarehouseTransferItem)("warehousetransfer/update_detail", wline).quantity_requested)

            App(Of PurchaseOrderAddToPending_Response)("purchase_order/addtopending", New PurchaseOrderAddToPending With {.stockno = item.stockno, .quantity = 2})
            Dim po = App(Of PurchaseOrderAddToPending_Response)("purchase_order/addtopending", New PurchaseOrderAddToPending With {.stockno = item.stockno, .quantity = 3})
            Assert.Equal(5D, po.quantity)
            Assert.Equal(5D, App(Of StockInfo)("stock_info/by/barcode/6001001").GlobalPendingOnOrder)
        Finally
            _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
        End Try
    End Sub
End Class
