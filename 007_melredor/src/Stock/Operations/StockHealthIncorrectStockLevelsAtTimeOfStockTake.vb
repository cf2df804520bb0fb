' For each active warehouse, takes every item from StMasterStatic.ItemsWithStdetailWarehouse and
' compares it with the item's most recent processed stock take line. It flags an item when the
' counted onhand differs from the stock on hand recalculated up to just before that take's audit
' number, and the take also recorded a quantity difference. The flagged items of each warehouse go
' into one new stock take, built through Stock_Take.forList. The new take numbers and the total
' item count are returned in Result. Progress text is raised through Progress, including messages
' passed on from stock take creation.
Imports melredor.DD.Stock
Imports melredor.Stock

Namespace Stock.Operations
Public Class StockHealthIncorrectStockLevelsAtTimeOfStockTake
    Public Class Result
        Public ItemCount As Integer
        Public StockTakesCreated As New List(Of Integer)
    End Class

    Public Event Progress(ByVal m As String)

    Private Sub SetPrg(ByVal m As String)
        RaiseEvent Progress(m)
    End Sub

    Public Function Run(ByVal ddx As MelreDorContext) As Result
        Dim res As New Result

        Dim warehouses = Stock_Warehouse.ActiveWarehouses(ddx)

        For Each warehouse In warehouses
            Dim warehouseno = warehouse.warehouseno
            SetPrg(String.Format("Warehouse {0} - Get Item List", warehouse.name))
            Dim items = StMasterStatic.ItemsWithStdetailWarehouse(ddx, warehouseno)

            Dim stocktake As New List(Of Integer)

            ' The per-item reads are bracketed by BeginRead/EndRead, and stock take creation only
            ' starts after EndRead.
            ddx.BeginRead()

            Dim i = 0

            For Each stockno In items
                i += 1


                SetPrg(String.Format("Warehouse {0} - Item {1} of {2}", warehouse.name, i, items.Count))

                'Get last stock_Take detail
                Dim takedetailno = ddx.getSQLvalueInt("select TAKEDETAILNO from STOCK_TAKE_DETAIL inner join stock_take on stock_take.TAKENO = stock_take_detail.takeno WHERE stockno = @stockno and warehouseno = @warehouseno and STOCK_TAKE.IS_PROCESSED = 1 AND STOCK_TAKE.auditno is not null order by stock_take_detail.takeno desc rows 1 ", New With {.stockno = stockno, .warehouseno = warehouseno})
                ' The query keeps only takes that are processed and have an auditno, and takes the
                ' highest takeno.
                If takedetailno Is Nothing Then
                    'If no takedetail me may just not have had a stocktake for the item
                    'Skip it

                Else
                    Dim takedetail = ddx.Load(Of Stock_Take_Detail)(takedetailno)
                    takedetail.loadTake(, False)

                    Dim take = takedetail.Take

                    'Get the SOH at the time of that line
                    Dim soh_original = StMasterStatic.Calculate_StockOnHand(ddx, stockno, warehouseno, take.date_generated.Value, , take.auditno.Value - 1)


                    'Diff.. if <> then error
                    Dim diffs = Math.Abs(takedetail.onhand - soh_original)
                    ' Flags the item only when both differ. For example, onhand 12 against a
                    ' recalculated 10 with QtyDiff 2 is flagged, while any take line with QtyDiff
                    ' 0 is not.
                    If diffs > 0 And takedetail.QtyDiff <> 0 Then
                        stocktake.Add(stockno)
                    End If
                End If

            Next

            ddx.EndRead()

            If stocktake.Count = 0 Then
                SetPrg(String.Format("Warehouse {0} OK", warehouse.name))
                ' A warehouse with nothing flagged gets no stock take and adds nothing to Result.
                Continue For
            Else
                'Create stocktake for this warehouse and these items
                SetPrg(String.Format("Creating Stock Take for {0} items", stocktake.Count))

                'Create a stock take in the db.
                Dim st As New Stock_Take
                st.Init(ddx)
                st.warehouseno = warehouseno
                st.description = "Detected SOH Incorrect"
                AddHandler st.CreateProgress, Sub(m) SetPrg(String.Format("Warehouse {0} - {1}", warehouse.name, m))
                st.forList(ddx, stocktake)
                ' Records whatever takeno forList leaves on st.
                res.StockTakesCreated.Add(st.takeno)
                res.ItemCount += stocktake.Count
            End If

        Next

        Return res

    End Function
End Class
End Namespace
