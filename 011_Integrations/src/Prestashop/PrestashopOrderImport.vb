Imports System.Xml.Linq
Imports melredor
Imports melredor.App
Imports melredor.Quote

Namespace Prestashop

''' <summary>
''' Imports web orders not yet linked (from integrate.prestashop.order.start on) as sales orders:
''' the customer from the customer import's mapping, lines by the product export's mapping or else
''' by reference as stock code, plus shipping and discount lines on the site's shipping and
''' discount items. Each order is saved in its own transaction.
''' </summary>
Public Class PrestashopOrderImport
    Inherits ImportOnlyItem(Of Qu_Sales_Order)

    Public Mapping As New Core_Prestashop_LinkMapper(Of Qu_Sales_Order)("Qu_Sales_Order", "orders", ImporterMain.siteno)

    Public Sub New(main As Prestashop)
        MyBase.New(main)
        URL_list = "/orders?display=full"
        XML_list_elm = "order"
        Title = "Sales Order Import"
    End Sub

    Public Overrides Sub Setup(ddx As MelreDorContext)
        Mapping.retrieve(ddx)
    End Sub

    Private Sub PrestashopOrderImport_Pre(ddx As MelreDorContext) Handles Me.Pre
        Dim config_start = ddx.Config.getConfigInt("integrate.prestashop.order.start")
        Dim from = Math.Max(Mapping.HighestPrestashopID, config_start)
        URL_list = String.Format("/orders?display=full&sort=[id_ASC]&filter[id]=>[{0}]", from)
    End Sub

    Private Sub PrestashopOrderImport_Process(ddx As MelreDorContext, xml As XElement) Handles Me.Process
        Dim psID = CStr(xml.Element("id"))
        If Mapping.ContainsPrestashopID(psID) Then Return

        Dim customers = ImporterMain.Resolve(Of PrestashopCustomer)
        Dim products = ImporterMain.Resolve(Of PrestashopProductExport)
        Try
            ddx.BeginSave()
            Dim so As New Qu_Sales_Order
            so.Init(ddx)
            so.customer_orderno = String.Format("PS {0} {1}", ImporterMain.store_domain, CStr(xml.Element("reference")))
            Dim branchno = ddx.Config.getConfigInt("integrate.prestashop.order.branch")
            If branchno <> 0 Then so.branchno = branchno
            so.note = "Payment:" & CStr(xml.Element("payment"))
            Dim id_customer = CStr(xml.Element("id_customer"))
            If customers IsNot Nothing AndAlso customers.Mapping.ContainsPrestashopID(id_customer) Then
                so.setCustomer(customers.Mapping.LocalObByPsID(ddx, id_customer))
            End If

            For Each row In xml.Descendants("order_row")
                Dim p As Stock.Stmaster = Nothing
                Dim pid = CStr(row.Element("product_id"))
                If products IsNot Nothing AndAlso products.Mapping.ContainsPrestashopID(pid) Then p = products.Mapping.LocalObByPsID(ddx, pid)
                If p Is Nothing Then p = Stock.Stmaster.findByStCode(ddx, CStr(row.Element("product_reference")))
                If p Is Nothing Then Throw New InvalidBizException(String.Format("Order {0}: product {1} '{2}' not found", psID, pid, CStr(row.Element("product_name"))))
                Dim line = so.addLine(ddx, p.stockno, p.main_unitno)
                line.description = CStr(row.Element("product_name"))
                line.quantity = CDec(Val(CStr(row.Element("product_quantity"))))
                line.unitprice_exc = Decimal.Parse(CStr(row.Element("unit_price_tax_excl")), Globalization.CultureInfo.InvariantCulture)
            Next

            Dim shipping = Decimal.Parse(If(CStr(xml.Element("total_shipping_tax_excl")), "0"), Globalization.CultureInfo.InvariantCulture)
            If shipping <> 0 Then
                Dim line = so.addLine(ddx, ImporterMain.ShippingStockNo, Nothing)
                line.unitprice_exc = shipping
            End If
            Dim discount = Decimal.Parse(If(CStr(xml.Element("total_discounts_tax_excl")), "0"), Globalization.CultureInfo.InvariantCulture)
            If discount <> 0 Then
                Dim line = so.addLine(ddx, ImporterMain.DiscountStockNo, Nothing)
                ' The discount item (is_discount, which Verify requires) turns the line negative.
                line.unitprice_exc = discount
            End If

            so.Calc()
            ddx.Save(so)
            so.Details.Save(ddx)
            Mapping.setMap(ddx, so.salesorderno, psID, Nothing)
            ddx.EndSave()
            ImporterMain.NewOrderCount += 1
        Catch ex As Exception
            ddx.RollbackTransaction()
            ImporterMain.Notices.Enqueue(String.Format("Order {0}: {1}", psID, ex.Message))
        End Try
    End Sub
End Class

''' <summary>
''' Pushes each exported item's level to its product-level stock_available record: uncommitted
''' (in stock less confirmed demand) or available stock, plus the suppliers' stock on hand when
''' set, reduced by integrate.prestashop.stocklevels.reduce_by_perc percent and rounded down. Only
''' levels that differ are sent.
''' </summary>
Public Class PrestashopStockLevel
    Inherits WSItemBase

    Public MappingStockLevelMain As New Core_Prestashop_LinkMapper(Of Stock.Stmaster)("Stmaster", "stock_availables", ImporterMain.siteno)

    Public Sub New(main As Prestashop)
        MyBase.New(main)
        Title = "Stock Levels"
    End Sub

    Public Overrides Sub Setup(ddx As MelreDorContext)
        MappingStockLevelMain.retrieve(ddx)
    End Sub

    Public Shared Function Level(ddx As MelreDorContext, stm As Stock.Stmaster) As Integer
        Dim q As Decimal
        If ddx.Config.getConfigBool("integrate.prestashop.stocklevels.use_uncommited", True) Then
            q = stm.instock - stm.confirmed_demand
        Else
            q = stm.stock_available
        End If
        If ddx.Config.getConfigBool("integrate.prestashop.stocklevels.add_supplier_soh", True) Then
            stm.Suppliers.Load(Nothing, False)
            For Each s In stm.Suppliers
                If Not s.do_not_use Then q += s.stock_onhand
            Next
        End If
        Dim perc = ddx.Config.getConfigInt("integrate.prestashop.stocklevels.reduce_by_perc")
        If perc > 0 Then q = q * (100 - perc) / 100
        Return CInt(Math.Floor(Math.Max(q, 0)))
    End Function

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim dg As New MelreDorQuery(Of Stock.Stmaster)(ddx)
        dg.AddCustomWhere(ImporterMain.SQLItemsWhere)
        dg.Run()
        Dim n = 0
        For Each stm In dg.List
            n += 1
            RaiseItemProgress(dg.List.Count, n, stm.stcode)
            If Not MappingStockLevelMain.ContainsKey(stm.stockno) Then Continue For
            Try
                Dim url = ImporterMain.buildAPIUrl("/stock_availables/{0}", MappingStockLevelMain(stm.stockno))
                Dim current = ImporterMain.WebGet(url, 0, 5)
                Dim sa = current.Element("stock_available")
                Dim qty = Level(ddx, stm)
                If CInt(Val(CStr(sa.Element("quantity")))) <> qty Then
                    sa.Element("quantity").Value = qty.ToString
                    ImporterMain.WebPut(url, New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), current).ToString, 0, 5)
                End If
            Catch ex As RestWebException
                ImporterMain.Notices.Enqueue(String.Format("Stock level {0}: {1}", stm.stcode, ex.FullMessage))
            End Try
            If ImporterMain.cts.IsCancellationRequested Then Exit For
        Next
    End Sub

    Public Overrides Sub Cleanup(ddx As MelreDorContext)
    End Sub
End Class

End Namespace
