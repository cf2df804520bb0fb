' Compares each stock item's transactions, in base units, against its average cost, its
' valuation-method cost and a FIFO unit cost. ProduceItem recomputes on-hand quantity and average
' cost as of ToDate, or today when ToDate is empty. It then reads the item's detail rows between
' FromDate and ToDate and totals the value differences over all of them. A DifferenceDetail is
' kept only for rows whose difference exceeds two cents.
Namespace Stock

Public Class TransactionsDifferentThanCurrentAvgCost

    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, TransactionsDifferentThanCurrentAvgCost.Difference)

    Public Class Difference

        Public Class DifferenceDetail


            Public Property Diff As Decimal
            Public Property DiffValuationMethod As Decimal
            Public ReadOnly Property DiffAbs As Decimal
                Get
                    Return Math.Abs(Diff)
                End Get
            End Property
            Public Property itemcode As String
            Public Property stdate As Date
            Public Property auditno As Integer
            Public Property stockno As Integer
            Public Property avgcost_transaction As Decimal
            Public Property avgcost_now As Decimal
            Public Property qty_ext As Decimal
            Public Property modu As String
            Public Property fifo As Decimal
            Public Property fifo_diff As Decimal
            Public ReadOnly Property FifoDiffAbs As Decimal
                Get
                    Return Math.Abs(fifo_diff)
                End Get
            End Property
            Public Property valuationmethodvalue_now As Decimal

            Public ReadOnly Property PercDiff As Decimal
                Get
                    ' Percentage by which the transaction's unit cost is below the current
                    ' average, rounded to one decimal: 9 against 10 gives 10.0. A current average
                    ' of zero is replaced by 1 so that no division by zero occurs.
                    Return Math.Round(100 - ((avgcost_transaction / IIf(avgcost_now = 0, 1, avgcost_now)) * 100), 1)
                End Get
            End Property
        End Class

        Public Property stockno As Integer
        Public Property itemcode As String
        Public Property Diff As Decimal
        Public Property DiffValuationMethod As Decimal
        ''' <summary>
        ''' Holds only the flagged transactions, while Diff and DiffValuationMethod total every
        ''' transaction that was read.
        ''' </summary>
        Public Details As New List(Of DifferenceDetail)

    End Class

    Public Overrides Function ProduceItem(ddx As MelreDorContext, stockno As Integer) As Difference

        Dim res As New Difference
        Dim upto As Date = Date.Today
        If (Me.ToDate.HasValue) Then upto = Me.ToDate.Value

        Dim stock As Stmaster = ddx.Load(Of Stmaster)(stockno)
        ' Overwrites instock and avecopr on the loaded record with values recomputed as of upto;
        ' the current-average calculation is used only when upto is today.
        stock.instock = StMasterStatic.Calculate_StockOnHand(ddx, stockno, Nothing, upto, Nothing, Nothing)
        If (upto = Date.Today) Then
            stock.avecopr = stock.Calculate_AverageCostPrice(ddx)
        Else
            stock.avecopr = stock.Calculate_AverageCostPriceAtDate(ddx, upto, Nothing)
        End If

        res.stockno = stockno
        res.itemcode = stock.stcode

        Dim q = ddx.NewQuery(Of Stdetail)()
        q.AddWhere("stockno", stockno)
        q.AddWhereBetweenDates("stdate", FromDate, ToDate)
        q.AddOrderBy("stdate desc")
        q.Run()

        ' FIFO is requested for a quantity of 1, so the result is used below as a per-unit cost.
        Dim fifo_value As Decimal = StMasterStatic.FIFO(ddx, stockno, 1, upto)

        ' Converts the main unit's cost into a base-unit cost; for example, 120 for a unit of 12
        ' gives 10.
        Dim valuationmethod_value As Decimal = Decimal.Divide(stock.CostForValue(ddx, stock.main_unitno, upto), stock.Main_Unit.unit_quantity)

        For Each tran In q.List

            tran.loadUnit(False, True)
            Dim qty As Decimal = tran.qty * tran.Unit.unit_quantity

            ' Costs here are per base unit, and qty is in base units. With avecopr 10, a costprice
            ' of 108 for a unit of 12 (9 each) and a qty of 2 of that unit (24 base units), diff
            ' is (10 - 9) * 24 = 24.
            Dim diff As Decimal = (stock.avecopr - (tran.costprice / tran.Unit.unit_quantity)) * qty
            Dim diffValuationMethod = (valuationmethod_value - (tran.costprice / tran.Unit.unit_quantity)) * qty

            ' A row is kept when either difference, rounded to cents, is above 0.02.
            If Math.Round(Math.Abs(diff), 2) > 0.02D Or Math.Round(Math.Abs(diffValuationMethod), 2) > 0.02D Then


                Dim det = New Difference.DifferenceDetail
                det.stockno = stockno
                det.stdate = tran.stdate
                det.auditno = tran.auditno
                det.itemcode = stock.stcode
                det.Diff = diff
                det.avgcost_now = stock.avecopr
                det.avgcost_transaction = tran.costprice / tran.Unit.unit_quantity
                det.qty_ext = qty
                det.modu = tran.module_

                det.fifo = fifo_value
                ' The sign is the reverse of Diff: this is positive when the transaction cost
                ' exceeds the FIFO unit cost.
                det.fifo_diff = ((tran.costprice / tran.Unit.unit_quantity) - fifo_value) * qty
                det.DiffValuationMethod = diffValuationMethod
                det.valuationmethodvalue_now = valuationmethod_value

                'add to result
                res.Details.Add(det)

            End If

            'running total
            res.Diff += diff
            res.DiffValuationMethod += diffValuationMethod

        Next

        ' Runs once per stock item, after all of its rows have been processed.
        ddx.ClearCache()

        Return res
    End Function

    Public FromDate As Date?
    ''' <summary>
    ''' ToDate also sets the valuation date for the on-hand quantity, average cost, FIFO and
    ''' valuation-method figures.
    ''' </summary>
    Public ToDate As Date?

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "TransactionsDifferentThanCurrentAvgCost"
        End Get
    End Property


End Class

End Namespace
