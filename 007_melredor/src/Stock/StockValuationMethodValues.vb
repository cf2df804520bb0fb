' Values every physical stock item three ways for comparison: on-hand quantity at FIFO cost,
' on-hand quantity at the stored average cost, and the spread of cost prices in its incoming stock
' detail rows. Run fetches the stock numbers that match the physical-stock filter, queues them on
' the read-only base task and starts it. ProduceItem then builds one StockValue for each stock
' number from its Stmaster record and detail rows.
Namespace Stock

Public Class StockValuationMethodValues
    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, StockValue)

    Public Class StockValue
        Public Property stockno As Integer
        Public Property stcode As String
        Public Property GL_Value As Decimal
        Public Property AvgCost_Value As Decimal
        Public Property FIFO_Value As Decimal
        Public Property OnHand As Decimal
        Public Property Movement As Decimal

        Public Property CostPriceMinMaxDiff As Decimal

        Public ReadOnly Property GLAvgDiff As Decimal
            Get
                Return GL_Value - AvgCost_Value
            End Get
        End Property

        Public ReadOnly Property AvgFIFODiff As Decimal
            Get
                ' Positive when the average-cost valuation is above the FIFO valuation.
                Return AvgCost_Value - FIFO_Value
            End Get
        End Property

        Public ReadOnly Property Display As String
            Get
                Return String.Format("{0}: avg:{1:n2} vs fifo:{2:n2} [{3:n2}] CostPriceMinMaxDiff:{4:n2}", stcode, AvgCost_Value, FIFO_Value, AvgFIFODiff, CostPriceMinMaxDiff)
            End Get
        End Property
    End Class

    Public Overrides Function ProduceItem(ddx As MelreDorContext, stockno As Integer) As StockValue
        Dim s As New StockValue
        s.stockno = stockno

        Dim stock As Stmaster = ddx.Load(Of Stmaster)(stockno)
        s.stcode = stock.stcode

        ' The stored instock figure is used as it stands, and both valuations below are based on
        ' this same quantity.
        s.OnHand = stock.instock

        'FIFO Value
        s.FIFO_Value = StMasterStatic.FIFO(ddx, stockno, s.OnHand, Nothing)

        'AvgCost value
        s.AvgCost_Value = stock.avecopr * s.OnHand

        'Movement Measure
        Dim q = ddx.NewQuery(Of Stdetail)()
        q.AddWhere("stockno", stockno)
        ' Only incoming rows with a positive qty count towards the cost-price spread; the ordering
        ' has no effect on Min and Max.
        q.AddWhere("qty", ">", 0)
        q.AddOrderBy("stdate desc,editdate desc")

        q.Run()
        Dim rows = q.List
        If (rows.Count > 0) Then
            Dim minrec = rows.Min(Function(row) row.costprice)
            Dim maxrec = rows.Max(Function(row) row.costprice)
            If maxrec > 0 Then
                ' Despite its name, this is the lowest cost price as a percentage of the highest,
                ' so min 8 and max 10 give 80. It stays 0 when there are no rows or when the
                ' highest price is not positive, which also avoids dividing by zero.
                s.CostPriceMinMaxDiff = (minrec / maxrec) * 100
            End If
        End If

        Return s
    End Function

    Public Overrides Sub Run(ddx As MelreDorContext)

        Dim physstock = ddx.getSQLScalarValuesInteger("select stockno from stmaster where " & Stmaster.SQLWHERE_PhysicalStock, Nothing)
        MyBase.IsReadOnly = True
        MyBase.AddRange(physstock, True)

        MyBase.Run(ddx)
    End Sub

End Class

End Namespace
