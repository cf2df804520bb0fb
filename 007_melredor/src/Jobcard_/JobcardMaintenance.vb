' Runs jobcard maintenance in three steps on the context passed to Run: it removes duplicate
' service feedback rows, marks jobcards that already have an invoice as completed, and then has
' the stock change handler recalculate stock items whose reservations disagree with open sales
' orders and jobcards. Progress is reported as 0, 1 and 3 before each step. The steps share only
' the context, but their order matters: the allocation query counts only jobcards with COMPLETED =
' 0, so jobcards completed by the invoice step drop out of the reservation totals.
Namespace Jobcard_
Public Class JobcardMaintenance
    Inherits MaintenanceBase
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Jobcard"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)

        Me.ReportProgress(0, "Fix for duplicate service feedback")
        DuplicateServiceFeedback(ddx)

        Me.ReportProgress(1, "Fix for invoiced jobcards not marked completed")
        ' A jobcard counts as invoiced when any INV_INVOICE row names its JOBNO. Such jobcards
        ' become completed, inactive (aktief=0) and ready for collection, and take that invoice
        ' number. Jobcards already completed are left untouched.
        ddx.runSQL("update JOBCARD " & _
                   "SET COMPLETED = 1," & _
                    "aktief=0," & _
                    "is_ready_for_collection=1," & _
                    "jobcard.invoiceno=(select INV_INVOICE.invoiceno from INV_INVOICE where INV_INVOICE.JOBCARDNO=JOBCARD.JOBNO) " & _
                   "where COMPLETED = 0 AND JOBCARD.JOBNO IN (select INV_INVOICE.JOBCARDNO " & _
                                                           "from INV_INVOICE where INV_INVOICE.JOBCARDNO = JOBCARD.JOBNO)")

        Me.ReportProgress(3, "Check and fix jobcard allocations")
        RecalcAllocationsThatAreOut(ddx)
    End Sub

    Private Sub DuplicateServiceFeedback(ddx As MelreDorContext)
        ' Keeps the highest SERVICEFEEDBACKNO for each jobcard that has more than one feedback
        ' row. For example, rows 4, 7 and 9 for one jobcard give keep=9, and the delete below
        ' removes 4 and 7.
        Dim dups = ddx.getSQLvalues("select jobcardno,max(SERVICEFEEDBACKNO) as keep " & _
                                    " from DB_SERVICE_FEEDBACK group by JOBCARDNO having count(jobcardno) > 1")
        ' Every delete for every duplicated jobcard is issued between this BeginSave and the
        ' EndSave below on the same context.
        ddx.BeginSave(False, False, Nothing, Nothing)
        For Each d In dups
            ddx.runSQL("DELETE FROM DB_SERVICE_FEEDBACK WHERE jobcardno=@jobno AND SERVICEFEEDBACKNO <> @keep",
                       New With {.jobno = d("jobcardno"), .keep = d("keep")})
        Next

        ddx.EndSave(False)
    End Sub

    Private Sub RecalcAllocationsThatAreOut(ddx As MelreDorContext)
        Dim RecalcSql As String

        ' The jobcard.reserve_stock setting defaults to true, and then reserved quantities are
        ' compared with required ones. Otherwise the query only lists stock that still has
        ' allocated quantities on open jobcards.
        If ddx.Config.getConfigBool("jobcard.reserve_stock", True) Then
            ' Each half of the union gives, per stock number, rqty (reserved) and qty (required),
            ' converted to base units through UNIT_QUANTITY. For sales orders both are the
            ' uninvoiced remainder; for open jobcards rqty is QUANTITY_allocated and qty is
            ' QUANTITY. An item is selected when the smaller of instock and total qty, minus total
            ' rqty, is not zero. For example, instock 5, qty 8 and rqty 3 give 5-3=2, so the item
            ' is recalculated.
            RecalcSql = <sql><![CDATA[ 
select reservedlevels.stockno
from
(SELECT  
  QU_SALES_ORDER_DETAIL.STOCKNO,coalesce(sum( (QU_SALES_ORDER_DETAIL.quantity-QUANTITY_INVOICED) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as rqty,
  coalesce(sum( (QU_SALES_ORDER_DETAIL.quantity-QUANTITY_INVOICED) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as qty
FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE
  QU_SALES_ORDER_DETAIL.quantity > QU_SALES_ORDER_DETAIL.quantity_invoiced AND
  QU_SALES_ORDER.IS_CANCELLED = 0 AND
  QU_SALES_ORDER.is_complete = 0 
group by QU_SALES_ORDER_DETAIL.STOCKNO
union all
SELECT
  JOBDETAILS.stockno,coalesce(sum(cast(JOBDETAILS.QUANTITY_allocated as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as rqty,
  coalesce(sum(cast(JOBDETAILS.QUANTITY as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as qty
FROM
  JOBCARD
  INNER JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  INNER JOIN STOCK_UNIT_PRICE ON JOBDETAILS.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE
  JOBCARD.CANCELLED = 0 AND
  jobcard.COMPLETED = 0 
group by JOBDETAILS.stockno) as reservedlevels
inner join stmaster on stmaster.stockno = reservedlevels.stockno
where stmaster.SERVICEITEM=0 and stmaster.NSIITEM=0 and instock>0
group by reservedlevels.stockno,STOCK_RESERVED,instock,stcode
having (iif(instock>sum(qty),sum(qty),instock)-sum(rqty)) <> 0
                          ]]></sql>.Value
        Else
            RecalcSql = <sql>
SELECT
  JOBDETAILS.stockno
FROM
  JOBCARD
  INNER JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
WHERE
  JOBCARD.CANCELLED = 0 AND
  jobcard.COMPLETED = 0 AND
  JOBDETAILS.QUANTITY_ALLOCATED > 0
group by JOBDETAILS.stockno
                      </sql>.Value
        End If

        ' The selected stock numbers are handed to StockChangedHandler with UpdateJobcards set, so
        ' jobcards are included in its run.
        Dim Stockids = ddx.getSQLScalarValuesInteger(RecalcSql, Nothing)
        Dim Stockchanged = New Stock.StockChangedHandler()
        Stockchanged.UpdateJobcards = True
        Stockchanged.Run(ddx, Stockids)

    End Sub

End Class
End Namespace
