' Runs a maintenance pass over open sales orders. It first allocates stock according to the
' configured allocation mode, then recalculates which orders can be filled, then reconciles packed
' quantities with the stock held in each packing warehouse. Cancellation is checked between
' stages, so a cancelled run stops before the next stage starts. The packing step groups per-stock
' differences into warehouse transfer orders, then sends and receives each one.
' DoAllocateOldestFirst lets callers run oldest-first allocation without holding an instance.
Imports ServiceStack.Common.Extensions
Imports melredor.Stock
Imports BackendServiceClient

Namespace Quote
Partial Public Class SalesOrderMaintenance
    Inherits MaintenanceBase
    Public Overrides Sub Run(ddx As MelreDorContext)
        ' The mode is read before each allocation stage, and at most one of "enoughstock" or
        ' "oldest" can match. Any other value skips allocation, but the fill calculation and
        ' packing check still run.
        If ddx.Config.getConfigStr("salesorder.stock.allocation.mode", True) = "enoughstock" Then
            ReportProgress(0, "Auto Allocate Where Enough Stock")
            'Find Sales Orders set to stock where enough stock is available
            SalesOrderStockAllocation.AllocateWhereEnoughStock(ddx, Nothing, Sub(msg As String) ReportProgress(0, msg), cts)
        End If
        If CancellationRequested Then Exit Sub
        If ddx.Config.getConfigStr("salesorder.stock.allocation.mode", True) = "oldest" Then
            ReportProgress(0, "Auto Allocate Oldest First")
            'Find Stock where there are sales and on-order, link those lines together
            AllocateOldestFirst(ddx, Nothing, Sub(msg As String) ReportProgress(30, msg))
        End If
        If CancellationRequested Then Exit Sub

        ReportProgress(60, "Calculating Orders that can be filled")
        ' This runs whatever the allocation mode, so fill flags reflect any allocation just made.
        SalesOrderStockAllocation.UpdateCanBeFilledAndHasStockAllocated(ddx)
        If CancellationRequested Then Exit Sub

        CheckAndFixPacking(ddx)
        If CancellationRequested Then Exit Sub
    End Sub
    Public Sub New()
        MyBase.setUISyncContext()
    End Sub
    Public Delegate Sub AllocateWhereEnoughStockFB(ByVal msg As String)

    'Transfers stock from other orders to fill this order (by moving quantity_available on the sales order line from one line to another)
    Public Shared Sub DoAllocateOldestFirst(ddx As MelreDorContext,
                                            Optional stocknos As List(Of Int32) = Nothing,
                                            Optional cb As AllocateWhereEnoughStockFB = Nothing)
        ' A fresh instance is needed because AllocateOldestFirst is an instance method; its
        ' progress and cancellation state belong only to this temporary object.
        Dim SOM As New SalesOrderMaintenance
        SOM.AllocateOldestFirst(ddx, stocknos, cb)
    End Sub

    Private Sub CheckAndFixPacking(ddx As MelreDorContext)
        ReportProgress(0, "Check and Fix Packing")

        ' Only open, uncancelled lines for ordinary stock items with both warehouses set are
        ' considered. Rows are grouped per stock and packing warehouse, and the lowest sending
        ' warehouse is taken. When no warehouse level row exists, on-hand is NULL, the HAVING
        ' comparison is unknown, and the group is dropped.
        Dim sql_load = <sql><![CDATA[
SELECT
  QU_SALES_ORDER_DETAIL.STOCKNO,sum(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED) as packed,STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as wh_onhand,
  packing_warehouseno,min(QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO) as SENDING_WAREHOUSENO
FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  left join STOCK_WAREHOUSE_LEVEL on STOCK_WAREHOUSE_LEVEL.stockno = QU_SALES_ORDER_DETAIL.STOCKNO and STOCK_WAREHOUSE_LEVEL.warehouseno = packing_warehouseno
  left join stmaster on stmaster.stockno = QU_SALES_ORDER_DETAIL.STOCKNO
WHERE IS_COMPLETE=0 AND IS_CANCELLED=0 and stmaster.nsiitem=0 and (stmaster.is_lot_tracking = 0 or stmaster.is_lot_tracking is null) AND stmaster.serviceitem=0 and stmaster.IS_DISCOUNT=0
and packing_warehouseno is not null and QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO is not null
group by QU_SALES_ORDER_DETAIL.STOCKNO,STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
packing_warehouseno
having sum(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED) > 0 and not sum(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED) = STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND
                      ]]></sql>.Value

        Dim orderdata = ddx.getSQLvalues(sql_load)

        Dim i = 0
        Dim transfers As New Dictionary(Of String, Stock_Wh_Transfer_Order)
        Dim total = orderdata.Count
        ' Positive QtyDiff means more is packed than the packing warehouse holds, so stock moves
        ' from the sending to the packing warehouse. Negative moves it back, using the absolute
        ' quantity.
        Dim addtransfer = Sub(sending_warehouseno As Int32, packing_warehouseno As Int32, stockno As Int32, QtyDiff As Decimal)
                              Dim key As String
                              Dim packdirection As Boolean
                              If QtyDiff > 0 Then
                                  packdirection = True
                              ElseIf QtyDiff = 0 Then
                                  'This should never happen
                                  Exit Sub
                              Else
                                  packdirection = False
                              End If
                              ' One transfer is built per warehouse pair and direction, e.g.
                              ' "3-5-True", and each stock row becomes a line on it.
                              key = $"{sending_warehouseno}-{packing_warehouseno}-{packdirection}"
                              Dim Transfer As Stock_Wh_Transfer_Order
                              If transfers.ContainsKey(key) Then
                                  Transfer = transfers(key)
                              Else
                                  Transfer = New Stock_Wh_Transfer_Order
                                  Transfer.Init(ddx)
                                  If packdirection Then
                                      Transfer.description = "Sales Order Packing Fix (Pack)"
                                      Transfer.sending_warehouseno = sending_warehouseno
                                      Transfer.receiving_warehouseno = packing_warehouseno
                                  Else
                                      Transfer.description = "Sales Order Packing Fix (Unpack)"
                                      Transfer.sending_warehouseno = packing_warehouseno
                                      Transfer.receiving_warehouseno = sending_warehouseno
                                  End If
                                  ' No transit warehouse is used, so stock moves directly between
                                  ' the two warehouses.
                                  Transfer.OmitTransitOK = True
                                  Transfer.transit_warehouseno = Nothing
                                  transfers(key) = Transfer
                              End If
                              ' Each stock and packing warehouse pair is one query group, so a
                              ' stock gets at most one line per transfer.
                              Dim trline = Transfer.addLine(stockno)
                              trline.quantity_sent = Math.Abs(QtyDiff)
                          End Sub
        For Each r In orderdata
            i += 1
            ReportProgress(0, $"Check and Fix Packing - {i} of {total}")
            Dim stockno As Int32 = r.Item("stockno")
            Dim packed As Decimal = r.Item("packed")
            Dim sending_warehouseno As Int32 = r.Item("sending_warehouseno")
            Dim wh_onhand As Decimal = r.Item("wh_onhand")
            Dim packing_warehouseno As Int32 = r.Item("packing_warehouseno")
            ' Example: 10 packed against 7 on hand gives 3, a Pack transfer of 3; 4 packed against
            ' 6 on hand gives -2, an Unpack transfer of 2.
            Dim QtyDiff As Decimal = packed - wh_onhand
            addtransfer(sending_warehouseno, packing_warehouseno, stockno, QtyDiff)

        Next
        i = 0
        total = transfers.Values.Count
        For Each Transfer In transfers.Values
            i += 1
            ReportProgress(0, $"Processing - {i} of {total}")
            ' Sending and then receiving straight away completes each transfer within this run, so
            ' stock lands in the target warehouse before the method returns.
            Transfer.Send(ddx, False)
            Transfer.Receive(ddx, False)
        Next
        Return
    End Sub

End Class
End Namespace
