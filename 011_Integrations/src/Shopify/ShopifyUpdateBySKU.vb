' Pushes stock figures, and optionally product status, bin tags and prices, from the stock records
' to Shopify. The first phase walks every Shopify variant that has a SKU and an inventory item id,
' looks the SKU up by stock code and computes its levels. Status, tag and price changes are sent
' inline as they are found. The second phase, run only when stock updates are enabled, reads
' inventory levels at the first active location and writes back the quantities that differ. It can
' then do the same with supplier totals at a separate location. Two dictionaries keyed by
' inventory item id carry results between the phases, and cancellation is checked between and
' within them.
Imports melredor
Imports melredor.Stock

Namespace Shopify
Public Class ShopifyUpdateBySKU
    Inherits ShopifyTask

    Public Sub New(s As ShopifySettings, sl As melredor.App.Core_Link_Main)
        MyBase.New(s, sl)
    End Sub
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Update By SKU"
        End Get
    End Property

    ''' <summary>
    ''' Available is the quantity for the main location; SupplierStockQty always totals usable
    ''' suppliers' on-hand, whatever the settings, and feeds the supplier location.
    ''' </summary>
    Private Class SIStockLevel
        Public Sub New(s As String, a As System.Decimal)
            SKU = s
            Available = a
        End Sub
        Public Property SKU As String
        Public Property Available As System.Decimal
        Public Property SupplierStockQty As System.Decimal
    End Class

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim ShopifyClient = GetAPIClient()

        ' ProductStock holds only variants matched to a stock record, while ProductSKU holds every
        ' variant with a SKU, so the second phase can report SKUs missing from SI and ignore
        ' unrelated inventory items.
        Dim ProductStock As New Dictionary(Of Long, SIStockLevel)
        Dim ProductSKU As New Dictionary(Of Long, String)
        ReportProgress(1, "Getting Shopify Product List")

        Dim ProgressCallBack As New Action(Of String)(Sub(m) ReportProgress(1, String.Format("Getting Shopify Product List - {0}", m)))


        Dim ProductList As List(Of Shopify.Rest.Product)

        ' Status updates need inactive products too, since a product may have to move back to
        ' active; otherwise only active products are fetched.
        If Shop.UpdateStatus Then
            ProductList = ShopifyClient.GetProductList(ProgressCallBack)
        Else
            ProductList = ShopifyClient.GetActiveProductList(ProgressCallBack)
        End If

        If CancellationRequested Then Return

        'get all available bins
        Dim availablebins As List(Of String) = ddx.getSQLScalarValues(Of String)("select DESCRIPTION from STBINLOCATIONS", Nothing)
        '--------------------------------------------------
        Dim rcount = 0

        ddx.BeginSave(False, False, Nothing, Nothing)
        For Each P In ProductList
            rcount += 1
            For Each [Variant] In P.variants
                If String.IsNullOrEmpty([Variant].sku) Then
                    Continue For
                End If

                If [Variant].inventory_item_id Is Nothing Then
                    Continue For
                End If

                ' Recorded before the lookup so a SKU with no stock record can still be named in a
                ' notice later.
                ProductSKU([Variant].inventory_item_id) = [Variant].sku
                ReportTaskProgressNonPerc(ProductList.Count, rcount, String.Format("Lookup Stock Level:{0}", [Variant].sku))
                Dim si_st = Stock.Stmaster.findByStCode(ddx, [Variant].sku)
                If si_st Is Nothing Then Continue For

                'get the availability level
                Dim StockLevel As New SIStockLevel([Variant].sku, 0)
                ' For example, instock 10 with confirmed_demand 3 gives 7 under UNRESERVED;
                ' otherwise stock_available is used as is.
                If Shop.StockLevelType = ShopifySettings.StockLevelTypeUNCOMMITED Then
                    StockLevel.Available = si_st.instock - si_st.confirmed_demand
                Else
                    StockLevel.Available = si_st.stock_available
                End If


                ' Service items start from 999, but the BOM and supplier additions below still add
                ' to it.
                If si_st.serviceitem Then
                    StockLevel.Available = 999
                End If

                'calculate avail for bom/recipe
                If si_st.bom Or si_st.recipeitem Then
                    ' Adds the quantity that could be built to the stock figure, e.g. 2 on hand
                    ' plus 5 makeable publishes 7.
                    StockLevel.Available += Stock.St_Bill_Of_Material.QuantityCanBeMade(ddx, si_st.stockno)
                End If

                ' The all-suppliers mode takes precedence over the preferred-supplier flag, and
                ' do_not_use suppliers are skipped.
                If Shop.AddAllSuppliersStockLevels Then
                    si_st.Suppliers.Load(Nothing, False)
                    For Each s In si_st.Suppliers
                        If s.do_not_use Then Continue For
                        StockLevel.Available += s.stock_onhand
                    Next
                Else
                    'add preferred supplier qty if required
                    If Shop.AddSupplierStockLevel Then
                        If si_st.PreferredSupplier IsNot Nothing Then
                            StockLevel.Available += si_st.PreferredSupplier.stock_onhand
                        End If
                    End If
                End If


                'for reporting purposes, add the suppliers qty
                si_st.Suppliers.Load(Nothing, False)
                ' For example, suppliers holding 4 and 6 where the 6 is flagged do_not_use give a
                ' SupplierStockQty of 4.
                For Each s In si_st.Suppliers
                    If s.do_not_use Then Continue For
                    StockLevel.SupplierStockQty += s.stock_onhand
                Next
                ProductStock([Variant].inventory_item_id) = StockLevel

                ' Discontinued maps to archived over either active state; otherwise isactive
                ' chooses active or draft. The API is called only when the status differs, and it
                ' is evaluated once per matched variant.
                If Shop.UpdateStatus Then
                    'update status
                    Dim newstatus As String
                    If si_st.isactive Then
                        newstatus = "active"
                    Else
                        newstatus = "draft"
                    End If
                    If si_st.is_discontinued Then
                        newstatus = "archived"
                    End If
                    If P.status <> newstatus Then
                        P.status = newstatus
                        ShopifyClient.UpdateProductStatus(P)
                    End If
                End If

                ' Existing tags equal to any bin description are dropped and the current bin is
                ' appended, e.g. "sale, A1" for an item now in B2 becomes "sale, B2". The join
                ' uses ", ", so "sale,B2" differs as text and is rewritten once.
                If Shop.ExportBinLocationAsTag Then
                    If si_st.binno.HasValue Then
                        'only update the tags if there is a binno
                        If P.tags Is Nothing Then P.tags = ""

                        Dim tags As New List(Of String)
                        For Each p1 In P.tags.Split(",")
                            p1 = p1.Trim
                            If p1 = "" OrElse availablebins.Contains(p1) Then
                            Else
                                tags.Add(p1)
                            End If
                        Next
                        'add the bin desc
                        tags.Add(si_st.Bin.description)
                        Dim newtag = String.Join(", ", tags)
                        If newtag <> P.tags Then
                            P.tags = newtag
                            ShopifyClient.UpdateProductTags(P)
                        End If

                    End If
                End If

                ' Price is pr10_inc unless a special is active. With a compare level, compare-at
                ' is the larger of that level and pr10_inc, e.g. level 12.00 and pr10 15.00 give
                ' 15.00.
                If Shop.UpdatePrices Then
                    Dim newprice As Decimal = si_st.Main_Unit.pr10_inc
                    Dim newspecial = UtilPricing.GetSpecial(ddx, si_st.Main_Unit, Nothing)
                    If newspecial.special_active Then newprice = newspecial.special_inc

                    Dim newcomparenewprice As Decimal?

                    If Shop.ComparePriceLevel > 0 Then
                        newcomparenewprice = Math.Max(si_st.Main_Unit.GetPriceInclByLevel(Shop.ComparePriceLevel), si_st.Main_Unit.pr10_inc)
                    Else 'use the existing compared to
                        newcomparenewprice = [Variant].compare_at_price
                    End If


                    ' Nullable Equals treats two empty compare-at prices as equal, so level 0 with
                    ' an unchanged price sends nothing.
                    If [Variant].price <> newprice Or [Variant].compare_at_price.Equals(newcomparenewprice) = False Then
                        ReportTaskProgressNonPerc(ProductList.Count, rcount, String.Format("Update Price:{0}", [Variant].sku))
                        [Variant].price = newprice
                        [Variant].compare_at_price = newcomparenewprice
                        ShopifyClient.SetPrice([Variant])
                    End If
                End If

            Next
            ' Checked once per product rather than per variant, and EndSave still runs after an
            ' early exit.
            If CancellationRequested Then Exit For
        Next
        ddx.EndSave(False)

        If CancellationRequested Then Return
        ' Price, status and tag work is already done at this point; only the stock-level phase
        ' depends on this flag.
        If Not Shop.UpdateStockLevelsBySKU Then Return


        Dim locationid As Long? = Nothing
        ReportProgress(2, "Getting Shopify Location")
        Dim LocationList = ShopifyClient.GetLocationList()
        ' The first active location returned is treated as the main stock location.
        For Each l In LocationList
            If l.active AndAlso locationid Is Nothing Then
                locationid = l.id
                Exit For
            End If
        Next

        'get stock levls
        Dim progresscallback2 As New Action(Of String)(Sub(m) ReportProgress(3, String.Format("Getting Shopify Stock Levels - {0}", m)))

        ReportProgress(3, "Getting Shopify Stock Levels")

        Dim invitemlist = ShopifyClient.GetInventoryLevels(locationid.Value, progresscallback2)

        If CancellationRequested Then Return

        ReportProgress(4, "Check Stock Levels")

        rcount = 0
        For Each I In invitemlist
            rcount += 1
            ' Matched items are compared and pushed, untracked ones produce a notice, SKUs without
            ' a stock record produce a notice, and anything else is ignored.
            If ProductStock.ContainsKey(I.inventory_item_id) Then
                'found
                Dim sistock = ProductStock(I.inventory_item_id)
                If I.available Is Nothing Then
                    Notices.Add(String.Format("SKU {0} - Quantity Not Tracked In Shopify", sistock.SKU))
                    Continue For
                End If
                If sistock.Available <> I.available Then
                    ReportTaskProgressNonPerc(invitemlist.Count, rcount, String.Format("Update {0} to {1}", sistock.SKU, sistock.Available))
                    ' Convert.ToInt64 rounds a fractional decimal to the nearest whole number,
                    ' with halves going to even, e.g. 2.5 becomes 2.
                    I.available = Convert.ToInt64(sistock.Available)
                    ShopifyClient.SetStockLevel(I)
                End If
            ElseIf ProductSKU.ContainsKey(I.inventory_item_id) Then
                Notices.Add(String.Format("SKU {0} - Not Found On SI", ProductSKU(I.inventory_item_id)))
            End If
            If CancellationRequested Then Return
        Next

        'do supplier stock levels
        If Shop.supplier_inventorylocationid Is Nothing = False Then

            ReportProgress(5, "Export Supplier Stock Levels")
            invitemlist = ShopifyClient.GetInventoryLevels(Shop.supplier_inventorylocationid.Value, progresscallback2)

            If CancellationRequested Then Return

            rcount = 0
            For Each I In invitemlist
                rcount += 1
                If ProductStock.ContainsKey(I.inventory_item_id) Then 'found
                    Dim sistock = ProductStock(I.inventory_item_id)
                    If I.available Is Nothing Then
                        Continue For
                    End If
                    If sistock.SupplierStockQty <> I.available Then
                        ReportTaskProgressNonPerc(invitemlist.Count, rcount, String.Format("Supplier Stock Level: Update {0} to {1}", sistock.SKU, sistock.SupplierStockQty))
                        I.available = Convert.ToInt64(sistock.SupplierStockQty)
                        ShopifyClient.SetStockLevel(I)
                    End If
                End If
                If CancellationRequested Then Exit For
            Next
        End If
    End Sub

End Class
End Namespace
