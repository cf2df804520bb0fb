' Queues stock items whose data changed and recalculates everything that depends on them, one item
' at a time through the inherited multi-consumer task. Callers set the boolean switches, add items
' with AddItem or pass stock numbers to Run, and Run hands the collected items to the base task,
' which calls ProcessItem for each one with its own context. ProcessItem refreshes and saves the
' stock master first, then, as switched on, reallocates open jobcards, sales orders and service
' items for that stock number. The switches are shared by every item of a run.
Imports melredor.Jobcard_
Imports melredor.Quote
Imports melredor.Customer

Namespace Stock

    Public Class StockChangedHandler
        Inherits MultiConsumerTaskWithDB(Of StockChangeItem)

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Stock Changed"
            End Get
        End Property

        ''' <summary>
        ''' Switches read by ProcessItem for every queued item; all default to off, so a run does no
        ''' work until one is set, and UpdateSuggested only takes effect together with
        ''' StockLevelChanged.
        ''' </summary>
        Public Property UpdateJobcards As Boolean = False
        Public Property UpdateSalesOrders As Boolean = False
        Public Property StockLevelChanged As Boolean = False
        Public Property RecalcFromDetail As Boolean = False
        Public Property CostpriceChanged As Boolean = False
        Public Property UpdateSuggested As Boolean = False
        Public Property UpdateEquipment As Boolean = False

        ''' <summary>
        ''' Keyed by StockChangeItem.Ident, so adding the same identity twice keeps only the last
        ''' item instead of processing it twice.
        ''' </summary>
        Private Items As New Dictionary(Of String, StockChangeItem)

        ''' <summary>
        ''' Without a warehouse the stock number is recalculated for all warehouses; a lot number is
        ''' only used when a warehouse is also given.
        ''' </summary>
        Public Sub AddItem(ByVal s As Integer, Optional ByVal wh As Integer? = Nothing, Optional lotn As Integer? = Nothing)
            Dim v As New StockChangeItem
            v.StockNo = s
            v.WarehouseNo = wh
            v.LotNo = lotn
            Items(v.Ident) = v
        End Sub

        Public Overloads Sub Run(ByVal ddx As MelreDorContext, ByVal stocknos As List(Of Integer))

            stocknos = stocknos.Distinct().ToList() 'distinct stock numbers

            For Each stockno In stocknos

                AddItem(stockno)

            Next

            Run(ddx)


        End Sub


        Public Overrides Sub Run(originddx As MelreDorContext)
            ' The queued items go to the base task before it runs, and errors gathered while
            ' processing are raised only after the whole run, by ThrowExceptions.
            AddRange(Items.Values.ToList(), True)
            MyBase.Run(originddx)
            ThrowExceptions()
        End Sub


        Private Sub DoEquipment(ByVal ddx As MelreDorContext, stockno As Integer)
            Dim qry As New MelreDorQuery(Of Db_Serviceitems)(ddx)
            qry.AddWhere("stockno", stockno)
            qry.Run()
            For Each serviceitem In qry.List
                serviceitem.UpdateStockStats(ddx)
                ddx.Save(serviceitem)
            Next
        End Sub

        Private Sub DoSalesOrders(ByVal ddx As MelreDorContext, stockno As Integer)
            ' Both modes trigger the same automatic allocation; with any other configured mode
            ' nothing is allocated here, but the fill flags and stock levels below are still
            ' refreshed.
            If ddx.Config.getConfigStr("salesorder.stock.allocation.mode") = "enoughstock" Then
                SalesOrderStockAllocation.AutoAllocateStockAndOnOrder(ddx, stockno)
            End If
            If ddx.Config.getConfigStr("salesorder.stock.allocation.mode") = "oldest" Then
                SalesOrderStockAllocation.AutoAllocateStockAndOnOrder(ddx, stockno)
            End If

            SalesOrderStockAllocation.UpdateCanBeFilledAndHasStockAllocated(ddx)
            Dim sm As Stmaster = ddx.Load(Of Stmaster)(stockno)
            sm.UpdateStockLevels(ddx)
            ddx.Save(sm)
        End Sub

        Private Sub UpdateJobcard(ByVal ddx As MelreDorContext, item As StockChangeItem)
            'allocate stock for all jobcard details containg this product; BUT ALL jobcards which contain this product.
            Dim stockno As Integer = item.StockNo
            Dim jobnos As List(Of Integer)
            Dim stm As Stmaster

            ' Open jobcards are those neither cancelled nor completed; ordering by date in lets
            ' the oldest jobcard allocate its stock first.
            Dim sql As String = <sql><![CDATA[
SELECT
distinct JOBCARD.jobno
FROM
  JOBCARD
  INNER JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
WHERE
  JOBCARD.CANCELLED = 0 AND
  jobcard.COMPLETED = 0       
and stockno=@stockno

ORDER BY datein ASC
                            ]]></sql>.Value

            jobnos = ddx.GetSQLScalarValuesInteger(sql, New With {.stockno = stockno})

            If jobnos.Count = 0 Then Exit Sub
            'update incoming stock numbers
            'this is because of incoming stock/jobs keeping track of stock on backorder
            For Each jobno As Integer In jobnos
                ' Levels are recalculated and saved before each jobcard's details allocate, so
                ' every jobcard sees the levels left after the previous jobcard's allocations were
                ' saved.
                stm = ddx.Load(Of Stmaster)(stockno)
                stm.UpdateStockLevels(ddx)
                ddx.Save(stm)
                Dim details As MelreDorQuery(Of melredor.Jobcard_.Jobdetails) = New MelreDorQuery(Of melredor.Jobcard_.Jobdetails)(ddx)
                details.AddWhere("jobno", jobno)
                details.AddWhere("stockno", stockno)
                details.Run()

                For Each det In details.List
                    det.DoAllocate()
                    ddx.Save(det)
                Next
            Next

            'update jobcard, the actual stock numbers
            stm = ddx.Load(Of Stmaster)(stockno)
            ' After all allocations the levels are refreshed once more, then each jobcard reloads
            ' its details and recalculates from them.
            stm.UpdateStockLevels(ddx)
            ddx.Save(stm)


            For Each jobno As Integer In jobnos
                Dim card As Jobcard = ddx.Load(Of Jobcard)(jobno)
                card.Details.Load()
                card.Calc()
                ddx.Save(card)
            Next
        End Sub

        Public Overrides Sub ProcessItem(ByVal ddx2 As MelreDorContext, item As melredor.Stock.StockChangeItem)
            If StockLevelChanged Or RecalcFromDetail Or CostpriceChanged Then
                Dim sm As Stmaster = ddx2.Load(Of Stmaster)(item.StockNo)
                If StockLevelChanged Then
                    ' With no warehouse, levels and lot levels are rebuilt for every warehouse;
                    ' otherwise only that warehouse, and that lot only when one is set.
                    If Not item.WarehouseNo.HasValue Then
                        sm.UpdateStockLevels(ddx2, False)
                        'update the lot levels for ALL warehouses
                        Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevels(ddx2, sm)
                        If UpdateSuggested Then sm.UpdateSuggested(ddx2)
                    Else
                        sm.UpdateStockLevels(ddx2, False, item.WarehouseNo)
                        If item.LotNo.HasValue Then
                            Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevel(ddx2, sm, item.WarehouseNo, item.LotNo)
                        End If
                        If UpdateSuggested Then sm.UpdateSuggested(ddx2, item.WarehouseNo)
                    End If

                    sm.Units.Load(ddx2)
                    For Each unit In sm.Units
                        unit.CheckWhileStockLastsSpecial(ddx2)
                    Next

                End If
                If RecalcFromDetail Then
                    sm.Maintenance_RecalcFromStDetail(ddx2)
                End If
                If CostpriceChanged Then
                    ' Cost history shifts one step: lastpr moves to lastbeforepr, the old average
                    ' becomes lastpr, and a new average is calculated before UpdatePrices runs,
                    ' e.g. lastpr 10 and avecopr 12 give lastbeforepr 10 and lastpr 12.
                    sm.lastbeforepr = sm.lastpr
                    sm.lastpr = sm.avecopr
                    sm.avecopr = sm.Calculate_AverageCostPrice(ddx2)
                    sm.UpdatePrices(ddx2)
                End If
                ddx2.Save(sm)
                ' The global level is updated in both branches, once the new levels are saved (it
                ' reads them from the database).
                If StockLevelChanged Then Stock_Global_Level.Update(ddx2, sm.stockno)
            End If

            If UpdateJobcards Then UpdateJobcard(ddx2, item)

            If UpdateSalesOrders Then DoSalesOrders(ddx2, item.StockNo)

            If UpdateEquipment Then DoEquipment(ddx2, item.StockNo)

        End Sub

    End Class

End Namespace
