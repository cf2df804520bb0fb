' Computes the value of stock three ways: from general-ledger balances on stock-type accounts,
' from average cost times quantity read directly from STMASTER, and from per-item calculators
' whose results are summed. Each calculator-based method lists stock numbers, sets the
' calculator's date and read-only flag, loads the numbers with AddRange, forwards the Progress
' event to a caller callback, runs it synchronously, then adds up ResultValues. The nested task
' classes wrap some of these methods so a DataTaskController can run them, and they leave the
' total in a public Result field.
Imports melredor.GL

Namespace Stock
Public Class StockValuator

    ''' <summary>
    ''' Lists every account whose acctype is Stock, then adds each account's debit minus credit over
    ''' gldetail rows dated on or before datum. An account with no rows contributes 0 through
    ''' GetValueOrDefault. Example: one account with 1000 debit and 300 credit plus another netting
    ''' 200 gives 900.
    ''' </summary>
    Public Shared Function StockValue_GL(ByVal ddx As MelreDorContext, ByVal datum As Date) As Decimal

        Dim accm = ddx.getSQLScalarValues("select accountno from glaccount where acctype=@acctype", New With {.acctype = Glacctype.Stock})

        Dim AccTotal As Decimal = 0
        Dim AccBalance As Decimal = 0

        For Each accountno In accm

            AccBalance = ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where accountno=@accountno AND gldate <= @datum", New With {.accountno = accountno, .datum = datum}).GetValueOrDefault(0)


            AccTotal += AccBalance

        Next

        Return AccTotal

    End Function


    ''' <summary>
    ''' Follows the same account loop as StockValue_GL, but selects gldetail rows by audit number
    ''' instead of a date cutoff, so the result is one audit's net effect on stock accounts.
    ''' </summary>
    Public Shared Function StockValue_GL_AuditOnly(ByVal ddx As MelreDorContext, auditno As Integer) As Decimal

        Dim accm = ddx.getSQLScalarValues("select accountno from glaccount where acctype=@acctype", New With {.acctype = Glacctype.Stock})

        Dim AccTotal As Decimal = 0
        Dim AccBalance As Decimal = 0

        For Each accountno In accm

            AccBalance = CDec(ddx.getSQLvalue("select sum(debit-credit) from gldetail where accountno=@accountno AND auditno = @auditno", New With {.accountno = accountno, .auditno = auditno}))


            AccTotal += AccBalance

        Next

        Return AccTotal

    End Function


    ''' <summary>
    ''' Rounds each row's AVECOPR times INSTOCK to 2 decimals before summing, so totals can differ
    ''' slightly from rounding the final sum. Example: 2.333 x 3 = 6.999 becomes 7.00. When no row
    ''' matches, the SQL sum is null and 0 is returned.
    ''' </summary>
    Public Shared Function StockValue_AvgCostInstockNow(ByVal ddx As MelreDorContext) As Decimal

        Dim stocknow = ddx.getSQLvalueDecimal("select  sum( Round(coalesce(CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STMASTER.INSTOCK AS DOUBLE PRECISION), 0), 2) ) " & _
" from STMASTER where instock <> 0 AND " & Stmaster.SQLWHERE_PhysicalStock)

        If stocknow.HasValue Then
            Return stocknow.Value
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Uses the same per-row rounding as StockValue_AvgCostInstockNow for one stockno. It filters
    ''' on SERVICEITEM = 0 and NSIITEM = 0 instead of SQLWHERE_PhysicalStock and has no instock
    ''' &lt;&gt; 0 test, so a zero-stock item simply yields 0.
    ''' </summary>
    Public Shared Function StockValue_AvgCostInstockNow_ForItem(ByVal ddx As MelreDorContext, stockno As Integer) As Decimal

        Dim stocknow = ddx.getSQLvalueDecimal("select  sum( Round(coalesce(CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STMASTER.INSTOCK AS DOUBLE PRECISION), 0), 2) ) " & _
" from STMASTER where SERVICEITEM = 0 and NSIITEM = 0 and stockno = @stockno", New With {.stockno = stockno})

        If stocknow.HasValue Then
            Return stocknow.Value
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Values one item's movements within a single audit. Quantities are converted to base units by
    ''' multiplying qty by the unit's UNIT_QUANTITY, then priced at the average cost calculated at
    ''' datum up to that audit. Example: 2 boxes of 12 at 0.50 average gives 24 x 0.50 = 12.
    ''' </summary>
    Public Shared Function StockValue_AvgCostInStock_AuditOnly(ByVal ddx As MelreDorContext, datum As Date, auditno As Integer, stockno As Integer) As Decimal

        Dim stm = ddx.Load(Of Stmaster)(stockno)

        Dim avgcost As Decimal = stm.Calculate_AverageCostPriceAtDate(ddx, datum, auditno)

        Dim qty = ddx.getSQLvalueDecimal("select sum(qty*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ) from stdetail" & _
        " inner join STOCK_UNIT_PRICE on (stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO) where auditno = @auditno AND stdetail.stockno = @stockno", New With {.auditno = auditno, .stockno = stockno}).GetValueOrDefault(0)
        Return qty * avgcost

    End Function


    ''' <summary>
    ''' The inner join keeps only physical items that have at least one STDETAIL row, and distinct
    ''' removes repeats from items with many movements.
    ''' </summary>
    Public Shared Function GetPhysicalStockNoInStDetailList(ByVal ddx As MelreDorContext) As List(Of Integer)
        Return ddx.getSQLScalarValuesInteger("select distinct STDETAIL.stockno from STDETAIL inner join stmaster on stmaster.stockno = stdetail.stockno where " & Stmaster.SQLWHERE_PhysicalStock, Nothing)
    End Function


    ''' <summary>
    ''' Both date bounds are inclusive, so a movement dated exactly date_to is counted.
    ''' </summary>
    Public Shared Function GetPhysicalStockNoInStDetailDateRangeList(ByVal ddx As MelreDorContext, ByVal date_from As Date, date_to As Date) As List(Of Integer)
        Return ddx.getSQLScalarValuesInteger("select distinct STDETAIL.stockno from STDETAIL inner join stmaster on stmaster.stockno = stdetail.stockno where " & Stmaster.SQLWHERE_PhysicalStock & " AND stdate >= @date_from AND stdate <= @date_to",
                                             New With {.date_from = date_from, .date_to = date_to})
    End Function


    ''' <summary>
    ''' Only items that have stock movements are valued, each as quantity at datum times average
    ''' cost at datum, optionally capped at end_auditno. The sum is not rounded.
    ''' </summary>
    Public Shared Function StockValue_AvgCostInStock(ByVal ddx As MelreDorContext, datum As Date, Optional end_auditno As Integer? = Nothing, Optional ByVal cb As Action(Of Integer, String) = Nothing, Optional ByVal cts As Threading.CancellationTokenSource = Nothing) As Decimal

        Dim stockvalue As Decimal = 0

        Dim stmasterList = GetPhysicalStockNoInStDetailList(ddx)

        Dim c As Integer = 0, total As Integer = stmasterList.Count

        Dim calc As StockValue_AvgCostInStock_Calculator

        calc = New StockValue_AvgCostInStock_Calculator()
        calc.Datum = datum
        calc.EndAuditno = end_auditno
        calc.workercount = 1
        calc.IsReadOnly = True


        ' Assigned only when the caller supplies one, so otherwise the calculator keeps its own
        ' token source.
        If cts IsNot Nothing Then
            calc.cts = cts
        End If

        calc.AddRange(stmasterList, True)
        AddHandler calc.Progress, Sub(taskperc, taskmsg)
                                      If cb IsNot Nothing Then
                                          cb(taskperc, taskmsg)
                                      End If
                                  End Sub
        ' The calculator runs on a context built by newMelreDorContext from ddx rather than on ddx
        ' itself.
        calc.RunSync(newMelreDorContext(ddx))

        For Each cr In calc.ResultValues
            stockvalue += cr
        Next

        ' A cancelled run returns -1 in place of the partial sum, so callers must treat -1 as a
        ' cancellation marker and not as a value.
        If cts IsNot Nothing AndAlso cts.IsCancellationRequested = True Then
            stockvalue = -1
        End If


        Return stockvalue

    End Function


    ''' <summary>
    ''' Unlike the other calculator methods, this one takes every physical stmaster item, including
    ''' items with no STDETAIL rows, and runs on ddx directly. cb is called without a null check, so
    ''' a callback is required. The total is rounded to 2 decimals only after summing.
    ''' </summary>
    Public Shared Function StockValue_FIFO(ByVal ddx As MelreDorContext, datum As Date, cb As Action(Of String)) As Decimal

        Dim stockvalue As Decimal = 0
        Dim stmasterList = ddx.getSQLScalarValuesInteger("select stockno from stmaster where " & Stmaster.SQLWHERE_PhysicalStock, Nothing)

        Dim c As Integer = 0, total As Integer = stmasterList.Count


        Dim calc As New StockValue_FIFO_Calculator

        calc.Datum = datum
        calc.IsReadOnly = True
        calc.AddRange(stmasterList, True)
        AddHandler calc.Progress, Sub(taskperc, taskmsg)
                                      cb(taskmsg)
                                  End Sub
        calc.RunSync(ddx)

        For Each cr In calc.ResultValues
            stockvalue += cr
        Next


        stockvalue = Math.Round(stockvalue, 2)
        Return stockvalue

    End Function

    ''' <summary>
    ''' Values each item with movements at its valuation-method cost per base unit. cb is called
    ''' without a null check, so it must be supplied. Cancellation is passed through, but unlike
    ''' StockValue_AvgCostInStock there is no -1 marker, so a cancelled run returns whatever
    ''' ResultValues holds.
    ''' </summary>
    Public Shared Function StockValue_ValuationMethod(ByVal ddx As MelreDorContext, datum As Date, ByVal cb As Action(Of Integer, String), Optional ByVal cts As Threading.CancellationTokenSource = Nothing) As Decimal

        Dim stockvalue As Decimal = 0
        Dim stmasterList = GetPhysicalStockNoInStDetailList(ddx)

        Dim c As Integer = 0, total As Integer = stmasterList.Count

        Dim calc As New StockValue_ValuationMethod_Calculator

        calc.Datum = datum
        calc.IsReadOnly = True
        calc.AddRange(stmasterList, True)

        If cts IsNot Nothing Then
            calc.cts = cts
        End If

        AddHandler calc.Progress, Sub(taskperc, taskmsg)
                                      cb(taskperc, taskmsg)
                                  End Sub
        calc.RunSync(newMelreDorContext(ddx))

        For Each cr In calc.ResultValues
            stockvalue += cr
        Next

        stockvalue = Math.Round(stockvalue, 2)
        Return stockvalue

    End Function


    ''' <summary>
    ''' Runs StockValue_GL for the date given to the constructor and leaves the total in Result once
    ''' Run returns. Setup does nothing.
    ''' </summary>
    Public Class StockValue_GLTask
        Inherits DataTaskBase

        Public Result As Decimal
        Dim datum As Date

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "GL Stock Value"
            End Get
        End Property


        Public Sub New(ByVal datum_ As Date)
            datum = datum_
        End Sub


        Public Overrides Sub Run(ByVal ddx As MelreDorContext)

            Result = StockValuator.StockValue_GL(ddx, datum)

        End Sub

        Public Overrides Sub Setup(ByVal dtc As DataTaskController)

        End Sub
    End Class

    Public Class StockValue_AvgCostInStockTask
        Inherits DataTaskBase

        Public Result As Decimal
        Dim datum As Date

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Stock Value Avg Cost"
            End Get
        End Property


        Public Sub New(ByVal datum_ As Date)
            datum = datum_
        End Sub


        Public Overrides Sub Run(ByVal ddx As MelreDorContext)
            ' end_auditno is left empty so no audit cap applies. Progress goes through
            ' ReportProgress and cancellation through the base cts, so Result is -1 if the task
            ' was cancelled.
            Result = StockValuator.StockValue_AvgCostInStock(ddx, datum, , Sub(i, m) ReportProgress(i, m), cts)
        End Sub

        Public Overrides Sub Setup(ByVal dtc As DataTaskController)

        End Sub
    End Class

    ''' <summary>
    ''' Produces one item's value as warehouse quantity at Datum times average cost at Datum, both
    ''' limited to EndAuditno when it is set. No rounding happens per item.
    ''' </summary>
    Private Class StockValue_AvgCostInStock_Calculator
        Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Decimal)

        Property Datum As Date
        Property EndAuditno As Integer? = Nothing

        Public Overrides Function ProduceItem(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As Decimal

            Dim stm = ddx.Load(Of Stmaster)(stockno)

            Dim qty As Decimal = stm.Calculated_InStock_Warehouse(ddx, , Datum,, EndAuditno:=EndAuditno)
            Dim avg As Decimal = stm.Calculate_AverageCostPriceAtDate(ddx, Datum, EndAuditno)

            Dim result = qty * avg

            Return result

        End Function


    End Class

    ''' <summary>
    ''' Values each item at Datum and at Datum2 and reports how the difference compares with
    ''' movements booked on Datum2. stdetailmove2 negates the cost of that day's stdetail rows in
    ''' base units, and diff2 subtracts it from diff. Example: values of 100 and 80 with movements
    ''' qty 5 x unit 1 x cost 4 give diff 20, stdetailmove2 -20 and diff2 40.
    ''' </summary>
    Public Class StockValue_AvgCostInStock_Calculator_DateCompare
        Inherits MultiConsumerTaskWithDBAndResult(Of Integer, StockValue_AvgCostInStock_Calculator_DateCompare.Result)

        Property Datum As Date
        Property Datum2 As Date

        Public Class Result

            Public stockno As Integer
            Public diff As Decimal
            Public stdetailmove2 As Decimal
            Public diff2 As Decimal
        End Class

        Public Overrides Function ProduceItem(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As Result

            Dim stm = ddx.Load(Of Stmaster)(stockno)

            ' Kept as Nothing, so neither date's quantity or average cost is capped by an audit
            ' number.
            Dim EndAuditno As Integer? = Nothing
            Dim qty As Decimal = stm.Calculated_InStock_Warehouse(ddx, , Datum,, EndAuditno:=EndAuditno)
            Dim avg As Decimal = stm.Calculate_AverageCostPriceAtDate(ddx, Datum, EndAuditno)
            Dim result1 = qty * avg

            Dim qty2 As Decimal = stm.Calculated_InStock_Warehouse(ddx, , Datum2,, EndAuditno:=EndAuditno)
            Dim avg2 As Decimal = stm.Calculate_AverageCostPriceAtDate(ddx, Datum2, EndAuditno)
            Dim result2 = qty2 * avg2

            Dim r As New Result
            r.stockno = stockno
            r.diff = result1 - result2
            r.stdetailmove2 = ddx.getSQLvalueDecimal("SELECT sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) * stdetail.COSTPRICE * - 1) " &
                                    "FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.stockno = @stockno AND stdate = @stdate",
                                    New With {.stockno = stockno, .stdate = Datum2}).GetValueOrDefault(0)
            r.diff2 = r.diff - r.stdetailmove2
            Return r

        End Function


    End Class

    ''' <summary>
    ''' Passes the item's warehouse quantity at Datum to StMasterStatic.FIFO, which prices that
    ''' quantity as of Datum. The result is returned unrounded.
    ''' </summary>
    Private Class StockValue_FIFO_Calculator
        Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Decimal)

        Property Datum As Date

        Public Overrides Function ProduceItem(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As Decimal

            Dim stm = ddx.Load(Of Stmaster)(stockno)

            Dim qty As Decimal = stm.Calculated_InStock_Warehouse(ddx, , Datum)

            Dim fifo = StMasterStatic.FIFO(ddx, stockno, qty, Datum)

            Return fifo
        End Function


    End Class




    Private Class StockValue_ValuationMethod_Calculator
        Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Decimal)

        Property Datum As Date

        Public Overrides Function ProduceItem(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As Decimal

            Dim stm = ddx.Load(Of Stmaster)(stockno)

            '1. based on main unit
            Dim qty As Decimal = stm.Calculated_InStock_Warehouse(ddx, Datum:=Datum)
            ' CostForValue is priced for the main unit, so dividing by its unit_quantity gives a
            ' cost per base unit to match qty. Example: 24 for a box of 12 gives 2, and 30 in
            ' stock yields 60.
            Dim avg As Decimal = stm.CostForValue(stm.Main_Unit, Datum) / stm.Main_Unit.unit_quantity

            Dim result = qty * avg

            Return result

        End Function


    End Class

    ''' <summary>
    ''' Wraps StockValue_ValuationMethod, forwarding progress through ReportProgress and
    ''' cancellation through the base cts. The rounded total is left in Result.
    ''' </summary>
    Public Class StockValue_ValuationMethodTask
        Inherits DataTaskBase

        Public Result As Decimal
        Dim datum As Date

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Stock Value Valuation Method"
            End Get
        End Property


        Public Sub New(ByVal datum_ As Date)
            datum = datum_
        End Sub


        Public Overrides Sub Run(ByVal ddx As MelreDorContext)

            Result = StockValuator.StockValue_ValuationMethod(ddx, datum, Sub(i, m) ReportProgress(i, m), cts)

        End Sub

        Public Overrides Sub Setup(ByVal dtc As DataTaskController)

        End Sub
    End Class


End Class
End Namespace
