' Pulls the shop's product list, matches each simple product and each product variation to a local
' stock record by SKU, and writes changed stock quantities and prices back to the shop. Variations
' are fetched and updated one API call at a time. Simple products are either queued into a
' ProductBatch that is sent when full or at the end, or updated directly, depending on
' UseBatching. Errors for a single product are collected in Exceptions and the loop carries on.
' The whole loop runs between ddx.BeginSave and EndSave, with a rollback if anything escapes.
' Cancellation is checked after the list fetch and after each product.
Option Explicit On
Option Strict On

Namespace Woocommerce
Public Class StockUpdateBySKU
    Inherits WooCommerceTask

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Stock Update By SKU"
        End Get
    End Property

    Public Sub New(s As Settings, sl As melredor.App.Core_Link_Main)
        MyBase.New(s, sl)
    End Sub

    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Dim c = GetAPIClient()

        ''load all the products
        ReportProgress(1, "Getting Product List")
        ' The callback passes each message from the client into the progress report.
        Dim items = c.GetProductList(Sub(m)
                                         ReportProgress(1, $"Getting Product List - {m}")
                                     End Sub)
        If CancellationRequested Then Exit Sub

        ReportProgress(1, "Get Settings")
        ' is_exclusive is True exactly when the shop's woocommerce_prices_include_tax setting
        ' reads "yes". It is passed to GetPrice for every matched item.
        Dim is_exclusive = c.GetTaxSetting("woocommerce_prices_include_tax").value = "yes"

        ' Starts empty, so the per-location quantity blocks below run only when the plugin is
        ' enabled and the link lookup returns associations.
        Dim locations As New melredor.MelreDorBindingList(Of melredor.App.Core_Link_Assoc)
        If ShopSettings.UseStockLocationPlugin Then
            Dim linkLocations = ShopLink.GetLinkLookup(ddx, melredor.App.Core_Link_Entitytype.StockLocation)
            locations = linkLocations.GetList(ddx)
        End If

        Dim useBatching As Boolean = ShopSettings.UseBatching
        ' One batch object is reused for the whole run and cleared after every send.
        Dim batch As New ProductBatch
        Try
            ddx.BeginSave()
            ' i is the 1-based position of the current product, used for progress and to detect
            ' the last product when deciding to send the batch.
            Dim i As Integer = 0
            For Each itm In items
                i += 1
                Try
                    ' Variable products never go into the batch: each variation is fetched and
                    ' updated immediately.
                    If itm.type = "variable" Then
                        ReportTaskProgressNonPerc(items.Count, i, $"Stock Item:{itm.sku}")
                        For Each variationID In itm.variations
                            Dim iv = c.GetProductVariant(itm.id, variationID)

                            ' A variation whose SKU has no local stock record is skipped without
                            ' any error.
                            Dim s = melredor.Stock.Stmaster.findByStCode(ddx, iv.sku)
                            If s Is Nothing Then Continue For

                            If ShopSettings.UpdateStockLevelsBySKU Then
                                Dim level = Me.GetLevel(s)

                                ' Unlike the simple-product branch, this comparison does not
                                ' round. For example, Available 4.6 against a shop quantity of 5
                                ' updates a variation, while Math.Round(4.6) = 5 leaves a simple
                                ' product unchanged. A missing shop quantity counts as 0.
                                If level.Available <> iv.stock_quantity.GetValueOrDefault Then
                                    ReportTaskProgressNonPerc(items.Count, i, $"Update Stock Level:{iv.sku}")
                                    iv.manage_stock = True
                                    iv.stock_quantity = level.Available
                                    ' Each warehouse level is matched to the location association
                                    ' whose local_id equals its warehouseno. Warehouses without an
                                    ' association are left out of the list sent to the shop.
                                    If locations.Count > 0 Then
                                        iv.locations = New List(Of StockLocationQuantity)
                                        For Each whlevel In melredor.Stock.Stock_Warehouse_Level.GetLevels(ddx, s.stockno)
                                            For Each assoc In locations
                                                If assoc.local_id = whlevel.warehouseno Then
                                                    Dim siv As New StockLocationQuantity
                                                    siv.id = CInt(assoc.remote_id)
                                                    siv.quantity = Convert.ToInt32(GetLevel(whlevel).Available)
                                                    iv.locations.Add(siv)
                                                End If
                                            Next
                                        Next
                                    End If
                                    ' When both stock and price differ, the variation is sent
                                    ' twice: here, and again at the price step with both changes
                                    ' on the same object.
                                    c.UpdateVariant(itm.id, iv)
                                End If

                            End If

                            If ShopSettings.UpdatePrices Then
                                Dim pl = GetPrice(is_exclusive, s)
                                ' Or evaluates both sides; an update happens when either price
                                ' differs, with a missing shop price counting as 0.
                                If iv.regular_price.GetValueOrDefault <> pl.RegularPrice Or iv.sale_price.GetValueOrDefault <> pl.SpecialPrice Then
                                    iv.regular_price = pl.RegularPrice
                                    iv.sale_price = pl.SpecialPrice
                                    If pl.SpecialActive Then
                                        iv.on_sale = True
                                        ' The sale window covers whole days, from the start of
                                        ' special_begin to the end of special_end.
                                        iv.date_on_sale_from = AppCore.Utils.datetimeBeginOfDay(pl.special_begin)
                                        iv.date_on_sale_to = AppCore.Utils.datetimeEndOfDay(pl.special_end)
                                    Else
                                        iv.on_sale = False
                                        iv.date_on_sale_from = Nothing
                                        iv.date_on_sale_to = Nothing
                                        iv.sale_price = Nothing
                                    End If
                                    ReportTaskProgressNonPerc(items.Count, i, $"Update Price:{iv.sku}")

                                    c.UpdateVariant(itm.id, iv)
                                End If
                            End If
                        Next

                    ElseIf itm.type = "simple" Then
                        ' This Continue For skips the batch check below. A skipped last product is
                        ' still covered by the flush after the loop.
                        If String.IsNullOrEmpty(itm.sku) Then Continue For
                        ReportTaskProgressNonPerc(items.Count, i, $"Stock Item:{itm.sku}")
                        Dim s = melredor.Stock.Stmaster.findByStCode(ddx, itm.sku)
                        If s Is Nothing Then Continue For


                        If ShopSettings.UpdateStockLevelsBySKU Then
                            Dim level = Me.GetLevel(s)

                            If Math.Round(level.Available) <> itm.stock_quantity.GetValueOrDefault Then
                                ReportTaskProgressNonPerc(items.Count, i, $"Update Stock Level:{itm.sku}")
                                itm.manage_stock = True
                                itm.stock_quantity = Convert.ToInt32(level.Available)
                                If locations.Count > 0 Then
                                    itm.locations = New List(Of StockLocationQuantity)
                                    For Each whlevel In melredor.Stock.Stock_Warehouse_Level.GetLevels(ddx, s.stockno)
                                        For Each assoc In locations
                                            If assoc.local_id = whlevel.warehouseno Then
                                                Dim siv As New StockLocationQuantity
                                                siv.id = CInt(assoc.remote_id)
                                                siv.quantity = Convert.ToInt32(GetLevel(whlevel).Available)
                                                itm.locations.Add(siv)
                                            End If
                                        Next
                                    Next
                                End If
                                ' With batching on, the product is only queued here and is sent
                                ' later at the batch check.
                                If useBatching Then
                                    batch.update.Add(itm)
                                Else
                                    c.UpdateProduct(itm)
                                End If
                            End If

                        End If

                        If ShopSettings.UpdatePrices Then
                            Dim pl = GetPrice(is_exclusive, s)
                            If itm.regular_price.GetValueOrDefault <> pl.RegularPrice Or itm.sale_price.GetValueOrDefault <> pl.SpecialPrice Then
                                itm.regular_price = pl.RegularPrice
                                itm.sale_price = pl.SpecialPrice
                                If pl.SpecialActive Then
                                    itm.on_sale = True
                                    itm.date_on_sale_from = AppCore.Utils.datetimeBeginOfDay(pl.special_begin)
                                    itm.date_on_sale_to = AppCore.Utils.datetimeEndOfDay(pl.special_end)
                                Else
                                    itm.on_sale = False
                                    itm.date_on_sale_from = Nothing
                                    itm.date_on_sale_to = Nothing
                                    itm.sale_price = Nothing
                                End If
                                If useBatching Then
                                    ' Both the stock and price steps change the same itm object,
                                    ' so a product already queued for its stock change carries its
                                    ' new price without being added again.
                                    If Not batch.update.Contains(itm) Then
                                        batch.update.Add(itm)
                                    End If
                                Else
                                    ReportTaskProgressNonPerc(items.Count, i, $"Update Price:{itm.sku}")
                                    c.UpdateProduct(itm)
                                End If
                            End If
                        End If

                    End If

                    ' The batch is sent when it is full or at the last product. The batch is
                    ' cleared in Finally even if the send throws, so those queued updates are not
                    ' retried during this run.
                    If useBatching AndAlso (batch.IsFull() Or items.Count = i) Then
                        ReportTaskProgressNonPerc(items.Count, i, $"Process Batch")
                        Try
                            Dim response = c.ProductBatch(batch)
                            Exceptions.AddRange(response.GetErrors)
                        Catch ex As Exception
                            Exceptions.Add(ex)
                        Finally
                            batch.Clear()
                        End Try
                    End If


                Catch ex As Exception
                    ' A failure on one product is recorded and the loop moves on to the next.
                    Exceptions.Add(ex)
                End Try
                ' Exit For still reaches the flush below, so updates already queued are sent even
                ' after cancellation.
                If CancellationRequested Then Exit For
            Next
            ' Sends whatever is still queued, which covers cancellation and a skipped last
            ' product.
            If useBatching AndAlso batch.update.Count > 0 Then
                ReportTaskProgressNonPerc(items.Count, i, $"Process Batch")
                Try
                    Dim response = c.ProductBatch(batch)
                    Exceptions.AddRange(response.GetErrors)
                Catch ex As Exception
                    Exceptions.Add(ex)
                Finally
                    batch.Clear()
                End Try
            End If
            ' EndSave is reached only when no exception escaped the loop. Otherwise the catch
            ' rolls back the local transaction and records the error.
            ddx.EndSave()
        Catch ex As Exception
            'rollack just in case
            ddx.RollbackTransaction()
            Exceptions.Add(ex)
        End Try


    End Sub

End Class
End Namespace
