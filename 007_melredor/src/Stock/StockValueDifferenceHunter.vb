' Scans the audit numbers posted to the general ledger in a date range and, for each audit,
' compares the stock value its stock detail rows imply with an average-cost valuation and with the
' ledger-side stock value from StockValuator. Run collects the audit numbers as the task's integer
' items, and ProduceItem turns one audit number into one StockValueDifference using the shared
' database context. Each result gets a detail row per stock item whose combined difference exceeds
' one cent. When the totals still fail to reconcile, it also gets one extra row holding the
' unexplained remainder.
Imports melredor.GL
Imports ServiceStack.Text
Imports melredor.Stock

Namespace Stock
    Public Class StockValueDifferenceHunter
        Inherits MultiConsumerTaskWithDBAndResult(Of Integer, StockValueDifferenceHunter.StockValueDifference)

        ''' <summary>
        ''' Inclusive bounds on gldate for the audit selection in Run; set only by the constructor.
        ''' </summary>
        Private Property PeriodFrom As Date
        Private Property PeriodTo As Date

        Sub New(fromdate As Date, todate As Date)
            Me.PeriodFrom = fromdate
            Me.PeriodTo = todate
        End Sub

        Public Overrides Sub Run(ddx As MelreDorContext)
            'get the transactions which have GL and DOC details
            Dim docs = ddx.getSQLScalarValuesInteger("select distinct auditno from gldetail where gldate >= @fd and gldate <= @td order by auditno asc", New With {.fd = Me.PeriodFrom, .td = Me.PeriodTo})
            ' The distinct audit numbers, in ascending order, are added as the task's items before
            ' the base run starts.
            Me.AddRange(docs, True)
            MyBase.Run(ddx)
        End Sub

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Stock Value Difference Finder"
            End Get
        End Property

        Public Overrides Function ProduceItem(ddx As MelreDorContext, auditno As Integer) As StockValueDifference
            Dim item As New StockValueDifference
            item.AuditNo = auditno
            Dim qGL As New MelreDorQuery(Of Gldetail)(ddx)
            qGL.AddWhere("auditno", auditno)
            qGL.Run(1, 1)
            ' An audit needs both a GL row and a stock detail row; if either is missing, the
            ' result has no details. Only the first row of each is used, for module, document
            ' reference and dates.
            If qGL.List.Count = 0 Then Return item
            'get the stdetail
            Dim qSt As New MelreDorQuery(Of Stdetail)(ddx)
            qSt.AddWhere("auditno", auditno)
            qSt.Run(1, 1)
            If qSt.List.Count = 0 Then Return item
            Dim stdetail = qSt.List(0)
            Dim gldet = qGL.List(0)
            'get all items in the stdetail...
            Dim stdate = stdetail.stdate
            Dim stocknosinTransaction = ddx.getSQLScalarValuesInteger("select distinct stockno from stdetail where auditno = @auditno", New With {.auditno = auditno})
            ' Ledger-side stock value of this audit, later compared with the sum of the
            ' average-cost totals.
            Dim overallDifference As Decimal = StockValuator.StockValue_GL_AuditOnly(ddx, auditno)
            Dim stockvalueIndifferenceCalced As Decimal = 0
            Dim difference_overall As Decimal = 0
            For Each stockno In stocknosinTransaction
                Dim stdiff As New StockValueDifference.StockValueDifferenceDetail
                With stdiff
                    .Stockno = stockno
                    .AuditNo = auditno
                    .Datum = stdate
                    .Modu = gldet.module_
                    .DocRef = gldet.docrefno
                    Dim stk = ddx.Load(Of Stmaster)(stockno)
                    .ItemCode = stk.stcode
                    'avoid non stocks
                    If (Not stk.IsStockPhysical) Then
                        ' Skipped items are left out of both running totals as well as the
                        ' details.
                        Continue For
                    End If
                    '... calculated qty and value regarding position...
                    'stdetail...
                    Dim qty_stdetail = ddx.getSQLvalueDecimal("select sum(qty*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ) from stdetail inner join STOCK_UNIT_PRICE on (stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO) where auditno = @auditno AND stdetail.stockno = @stockno", New With {.auditno = auditno, .stockno = stockno})
                    'avoid items with no qty...
                    If (qty_stdetail = 0) Then
                        ' Skipping zero quantities also keeps the cost-price division below from
                        ' dividing by zero.
                        Continue For
                    End If
                    ' The quantity is in base units because each line's qty is scaled by its
                    ' unit's UNIT_QUANTITY. Positive values take the receiving branches below and
                    ' negative values the issue branches.
                    .Qty_StDetail = qty_stdetail
                    Dim qty_day = stk.Calculated_InStock_Warehouse(ddx, Nothing, stdate, Nothing, auditno)
                    ' qty_post is the day's calculated quantity with this transaction's quantity
                    ' taken back out; only the negative-stock test uses it.
                    Dim qty_post = qty_day + (qty_stdetail * (-1))
                    .Qty_OnHand = qty_day
                    'st detail calculation
                    .Total_StDetail = ddx.getSQLvalueDecimal("select sum(qty*STOCK_UNIT_PRICE.UNIT_QUANTITY*cast(costprice as double precision)/STOCK_UNIT_PRICE.UNIT_QUANTITY ) from stdetail inner join STOCK_UNIT_PRICE on (stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO) where auditno = @auditno and stdetail.stockno = @stockno", New With {.auditno = auditno, .stockno = stockno})
                    ' The unit quantity cancels in the SQL, so the total is the sum of qty times
                    ' costprice. Example: an issue of -4 at 10 gives a total of -40 and a cost
                    ' price of 10.
                    .Costprice_StDetail = .Total_StDetail / qty_stdetail
                    'avg cost calculation
                    If (qty_stdetail > 0) Then
                        ' Receivings are valued at their own cost price, so their TotalValueDiff
                        ' is zero. Issues are revalued at the average cost up to this audit.
                        ' Example: -4 with an average of 12 gives Total_AvgCost -48 and
                        ' TotalValueDiff -8.
                        .Costprice_Avgcost = .Costprice_StDetail
                        .Total_AvgCost = .Costprice_Avgcost * qty_stdetail
                    Else
                        .Costprice_Avgcost = stk.Calculate_AverageCostPriceAtDate(ddx, stdate, auditno)
                        .Total_AvgCost = .Costprice_Avgcost * qty_stdetail
                    End If
                    If (.TotalValueDiff <> 0) Then
                        .Note = "Cost price different to calculated avg cost price"
                    End If
                    'negative stocks
                    If ((qty_stdetail > 0 And qty_day <= 0) Or (qty_stdetail < 0 And qty_post <= 0) Or (qty_stdetail < 0 And qty_day < 0)) Then
                        'recalculate positive stock at previous date
                        If (qty_stdetail > 0 And Not stk.recipeitem) Then
                            ' Only non-recipe receivings get a value here: qty times (average cost
                            ' before this audit minus the receiving price). Example: receiving 5
                            ' at 10 with a prior average of 8 gives -10. The note replaces any
                            ' earlier one.
                            Dim avgp_preaud = stk.Calculate_AverageCostPriceAtDate(ddx, stdate, auditno - 1)
                            Dim diff As Decimal = avgp_preaud - .Costprice_StDetail
                            .NegativeStockDiff = qty_stdetail * diff
                            .Note = "Receiving on negative stock levels with changed costprice"
                        End If
                    End If
                    If (Math.Abs(.GlobalDiff) > 0.01) Then
                        ' Rows are reported only above one cent, but every physical, non-zero item
                        ' still feeds both running totals.
                        item.Details.Add(stdiff)
                    End If
                    stockvalueIndifferenceCalced = stockvalueIndifferenceCalced + .Total_AvgCost
                    difference_overall = difference_overall + .GlobalDiff
                End With
            Next
            ' Example: average-cost totals of 100 against a ledger value of 90 give a
            ' total_difference of 10. If the summed GlobalDiff is 4, the residual is -6, and both
            ' magnitudes exceed 0.1.
            Dim total_difference = stockvalueIndifferenceCalced - overallDifference
            Dim residual_difference = difference_overall - total_difference
            If (Math.Abs(total_difference) > 0.1 AndAlso Math.Abs(residual_difference) > 0.1) Then
                ' The remainder row is added only when the stock and GL dates match. It has no
                ' stock number or item code.
                If (stdetail.stdate = gldet.gldate) Then
                    Dim tan_difference As New StockValueDifference.StockValueDifferenceDetail
                    tan_difference.AuditNo = auditno
                    tan_difference.Datum = stdate
                    tan_difference.Modu = gldet.module_
                    tan_difference.DocRef = gldet.docrefno
                    tan_difference.AuditTotalDiff = residual_difference
                    tan_difference.Note = "Additional Difference On Total Audit Trail"
                    item.Details.Add(tan_difference)
                End If
            End If
            Return item
        End Function

        ''' <summary>
        ''' One result per audit; an empty Details list means nothing above the thresholds was
        ''' found.
        ''' </summary>
        Public Class StockValueDifference
            Property AuditNo As Integer
            Public Details As New List(Of StockValueDifferenceDetail)

            Public Class StockValueDifferenceDetail
                Property AuditNo As Integer
                Property Modu As String
                Property DocRef As Integer
                Property Datum As Date
                Property ItemCode As String
                Property Stockno As Integer
                Property Total_AvgCost As Decimal
                Property Total_StDetail As Decimal
                Property Costprice_Avgcost As Decimal
                Property Costprice_StDetail As Decimal
                Property Qty_StDetail As Decimal
                Property Qty_OnHand As Decimal
                Property NegativeStockDiff As Decimal
                Property AuditTotalDiff As Decimal

                Public ReadOnly Property TotalValueDiff As Decimal
                    Get
                        Return Me.Total_AvgCost - Me.Total_StDetail
                    End Get
                End Property

                Public ReadOnly Property CostpriceDiff As Decimal
                    Get
                        Return Me.Costprice_Avgcost - Me.Costprice_StDetail
                    End Get
                End Property

                ''' <summary>
                ''' Item rows carry TotalValueDiff and NegativeStockDiff, while the remainder row
                ''' carries only AuditTotalDiff, so its TotalValueDiff is zero.
                ''' </summary>
                Public ReadOnly Property GlobalDiff As Decimal
                    Get
                        Return Me.TotalValueDiff + Me.NegativeStockDiff + Me.AuditTotalDiff
                    End Get
                End Property

                Property Note As String
            End Class
        End Class
    End Class
End Namespace
