Imports melredor.Stock

Namespace Quote
Partial Public Class SalesOrderMaintenance

    ''' <summary>
    ''' Allocates stock and stock on order to open sales order lines, oldest order first, for the
    ''' given items or else every item on an open order line still to invoice. Each item is done
    ''' in its own save on a new context, repeated after a deadlock, and its levels are
    ''' recalculated in the same save. Cancellation is checked between items.
    ''' </summary>
    Public Sub AllocateOldestFirst(ddx As MelreDorContext, Optional stocknos As List(Of Integer) = Nothing, Optional cb As AllocateWhereEnoughStockFB = Nothing)
        If stocknos Is Nothing Then
            stocknos = ddx.getSQLScalarValuesInteger(<sql>SELECT
  distinct STMASTER.STOCKNO
FROM
  STMASTER
  INNER JOIN QU_SALES_ORDER_DETAIL ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
WHERE
  QU_SALES_ORDER.IS_CANCELLED = 0 AND
  QU_SALES_ORDER.IS_COMPLETE = 0 AND
  STMASTER.SERVICEITEM = 0 AND
  STMASTER.NSIITEM = 0 AND
  QU_SALES_ORDER_DETAIL.QUANTITY-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.quantity_cancelled > 0
</sql>.Value, Nothing)
        End If
        Dim i As Integer = 0
        For Each stockno In stocknos
            i += 1
            If cb IsNot Nothing Then cb(String.Format("Allocating Oldest First {0} of {1}", i, stocknos.Count))
            Dim done As Boolean = False
            While Not done
                Dim ddxc As MelreDorContext = newMelreDorContext(ddx)
                Try
                    ddxc.BeginSave(False, False, Nothing, Nothing)
                    SalesOrderStockAllocation.AutoAllocateStockAndOnOrder(ddxc, stockno)
                    Dim stmaster = ddxc.Load(Of Stmaster)(stockno)
                    stmaster.UpdateStockLevels(ddxc, False, Nothing)
                    ddxc.Save(stmaster)
                    ddxc.EndSave(False)
                    done = True
                Catch ex As DatabaseDeadlockException
                    ddxc.RollbackTransaction()
                End Try
            End While
            If CancellationRequested Then Return
        Next
    End Sub

End Class
End Namespace
