Imports AppCore
Namespace Invoice
Public Class InvoiceSummary
    Inherits MultiConsumerTaskWithDB(Of ToDo)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Sales Summary"
        End Get
    End Property
    ''' <summary>
    ''' Chooses full rebuild over incremental update. Run can switch it on for a large backlog, and
    ''' ProcessItem reads it afterwards to pick the per-date merge, so it must be settled before
    ''' MyBase.Run.
    ''' </summary>
    Private _reset As Boolean = False
    ''' <summary>
    ''' Requests the VerifyCheck pass; Run skips it when _reset is already set at that point,
    ''' because a rebuild deletes every summary row in any case.
    ''' </summary>
    Private _check As Boolean = False
    Public Sub New(Optional Reset As Boolean = False, Optional Check As Boolean = False)
        _reset = Reset
        _check = Check
    End Sub

    ''' <summary>
    ''' Returns 0 rather than Nothing when the count query yields no value.
    ''' </summary>
    Public Shared Function PendingCount(ddx As MelreDorContext) As Integer
        Return If(ddx.getSQLvalueInt("select count(*) from INV_SUMMARY_PENDING"), 0)
    End Function
    ''' <summary>
    ''' Finds dates whose stored summary disagrees with totals recomputed from the invoice and
    ''' credit-note lines. It queues every invoice and credit note of those dates as pending, and
    ''' removes those dates' summary rows whose stock and warehouse no longer appear on any line. It
    ''' only queues and deletes; the recomputation happens in the pending run that follows in Run.
    ''' </summary>
    Private Sub VerifyCheck(ddx As MelreDorContext)
        ' The should CTE rebuilds the totals with the same formulas as the merge queries. A stored
        ' row is reported when no recomputed row matches its date, stock and warehouse, or when
        ' any of the three totals differs by more than 0.01, e.g. stored turnover 100.00 against
        ' recomputed 100.02. A date can appear several times, once per mismatching row.
        Dim todos As List(Of Date) = ddx.getSQLScalarValues(Of Date)(<sql>
with should as 
(  
 select datum,stockno,warehouseno,
 sum(quantity) as quantity,
 sum(turnover) as turnover,
 sum(profit) as profit
 from
 (  
  select
  INVOICEDATE as datum,  
  sum(cast(INV_INVOICE_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.unit_quantity * iif(INV_INVOICE_DETAIL.IS_RETURN=1,-1,1)) as quantity,
  sum(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC) as turnover,
  sum(
Round(CAST(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC AS DOUBLE PRECISION) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) * INV_INVOICE_DETAIL.QUANTITY * INV_INVOICE_DETAIL.COSTPRICE), 2)
) AS profit,
    INV_INVOICE_DETAIL.stockno,
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) as warehouseno
  
from
inv_invoice
inner join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = inv_invoice.INVOICENO)
inner JOIN STOCK_UNIT_PRICE ON INV_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO


group by
    INV_INVOICE_DETAIL.stockno,
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO),
    INVOICEDATE

UNION ALL

select
  CREDITNOTEDATE as datum,  
sum(INV_CREDITNOTE_DETAIL.QUANTITY* cast(STOCK_UNIT_PRICE.unit_quantity as double precision)* iif(INV_CREDITNOTE_DETAIL.IS_RETURN=1,1,-1)) as quantity,
sum(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC * -1) as turnover,
sum(
  (cast(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC as DOUBLE PRECISION) * -1) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as DOUBLE PRECISION) * INV_CREDITNOTE_DETAIL.QUANTITY * INV_CREDITNOTE_DETAIL.COSTPRICE * -1) 
) AS profit,
    INV_CREDITNOTE_DETAIL.stockno,
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) as warehouseno
  
from
INV_CREDITNOTE
inner join INV_CREDITNOTE_DETAIL on (INV_CREDITNOTE_DETAIL.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)
inner JOIN STOCK_UNIT_PRICE ON INV_CREDITNOTE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO


group by
    INV_CREDITNOTE_DETAIL.stockno,
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO),
    CREDITNOTEDATE
    )
group by datum,stockno,warehouseno
)


SELECT inv_summary_day.datum
FROM inv_summary_day
left join should ON inv_summary_day.stockno = should.stockno AND inv_summary_day.datum = should.datum and inv_summary_day.warehouseno = should.warehouseno
where 
should.datum is null
OR
abs(should.quantity - inv_summary_day.quantity) > 0.01
OR
abs(should.turnover - inv_summary_day.turnover) > 0.01
OR
abs(should.profit - inv_summary_day.profit) > 0.01
                      </sql>.Value, Nothing)

        ' Dates that still have summary rows but no invoice or credit note at all; the loop below
        ' queues nothing for them and only deletes their rows.
        Dim todosEmpty As List(Of Date) = ddx.getSQLScalarValues(Of Date)(<sql>
select distinct inv_summary_day.datum
from
inv_summary_day
where
not exists(select 1 from INV_INVOICE WHERE invoicedate = inv_summary_day.datum)
and
not exists(select 1 from INV_CREDITNOTE WHERE CREDITNOTEDATE = inv_summary_day.datum)
                  </sql>.Value, Nothing)

        todos.AddRange(todosEmpty)

        For Each td In todos
            ddx.runSQL("INSERT INTO INV_SUMMARY_PENDING (invoiceno) select distinct invoiceno from inv_invoice WHERE invoicedate = @datum", New With {.datum = td})
            ddx.runSQL("INSERT INTO INV_SUMMARY_PENDING (CREDITNOTENO) select distinct CREDITNOTENO from INV_CREDITNOTE WHERE CREDITNOTEDATE = @datum", New With {.datum = td})
            ' Summary rows of this date whose stock and warehouse combination has no invoice or
            ' credit-note line. A merge cannot remove such rows because its source produces
            ' nothing for them, so they are deleted here by primary key.
            Dim children As List(Of Integer) = ddx.getSQLScalarValues(Of Integer)(<sql>
select INVSUMMARYDAY_NO
from
inv_summary_day
where
datum = @datum
AND
not exists(
select 1 from INV_INVOICE 
inner join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = INV_INVOICE.INVOICENO)
WHERE invoicedate = inv_summary_day.datum AND INV_INVOICE_DETAIL.stockno = inv_summary_day.stockno AND
coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) = inv_summary_day.warehouseno )
and
not exists(select 1 from INV_CREDITNOTE
inner join INV_CREDITNOTE_DETAIL on (INV_CREDITNOTE_DETAIL.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO) 
WHERE CREDITNOTEDATE = inv_summary_day.datum and INV_CREDITNOTE_DETAIL.STOCKNO = inv_summary_day.stockno AND
coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) = inv_summary_day.warehouseno)
                  </sql>.Value, New With {.datum = td})
            For Each c In children
                ddx.runSQL("DELETE FROM inv_summary_day WHERE INVSUMMARYDAY_NO = @pk", New With {.pk = c})
            Next
        Next

    End Sub


    ''' <summary>
    ''' Order matters: optional check, snapshot of pending keys, choice of rebuild or incremental
    ''' mode, queue filling, base run, then deletion of the snapshot's pending rows. The Finally
    ''' block reactivates indexes in rebuild mode even on an early return or an exception.
    ''' </summary>
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)

        If _check And Not _reset Then
            Me.ReportProgressBeforeExecute(1, "Verify Check...")
            VerifyCheck(ddx)
        End If

        ' Snapshot taken before processing; only these rows are deleted at the end, so documents
        ' queued during the run stay pending for the next one.
        Dim rowsInSummaryPendingPks As List(Of Integer) = ddx.getSQLScalarValuesInteger("SELECT INVSUMMARYPENDING_NO FROM INV_SUMMARY_PENDING", Nothing)
        Dim rowsInSummaryPending As Integer = rowsInSummaryPendingPks.Count
        ' Switches to a full rebuild when the backlog exceeds 10000 rows and also 20% of all
        ' invoices: 12000 pending against 50000 invoices exceeds the limit of 10000, while with
        ' 100000 invoices the limit is 20000 and the run stays incremental.
        If rowsInSummaryPending > 10000 Then
            Dim totalInvoices As Integer = ddx.getSQLvalueInt("select count(*) from INV_INVOICE").GetValueOrDefault(0)
            If rowsInSummaryPending > totalInvoices * 0.2 Then
                _reset = True
            End If
        End If


        Dim sql As String
        If _reset Then
            Me.ReportProgressBeforeExecute(1, "Clean")
            ' Every summary row goes, so the rebuild recreates the table from all dates.
            ddx.runSQL("delete from inv_summary_day")

            ' One item per distinct date that has an invoice or a credit note; only Datum is
            ' selected, which is all ProcessItemPerDatum uses.
            sql = <sql>
select distinct datum FROM
(
select distinct
INV_INVOICE.INVOICEDATE as datum
FROM
INV_INVOICE

UNION ALL

select distinct 
INV_CREDITNOTE.CREDITNOTEDATE as datum
FROM
INV_CREDITNOTE

)</sql>.Value

            #Region "Disable indexes"
            Me.ReportProgressBeforeExecute(1, "Suspending Indexes...")
            Dim ddsync As New DataSchema.ddSync
            Dim table = ddsync.GetTableByName("inv_summary_day")
            ' Restarts the primary-key generator of the emptied table at 1, with the generator
            ' name taken from the schema description.
            ddx.runSQL(String.Format("alter sequence {0} restart with 1", table._primarykeycolumn.generatorName))
            ' Indexes are switched off during the bulk merges and switched back on in the Finally
            ' block.
            For Each i In table._indexes
                ddx.runSQL(String.Format("ALTER INDEX {0} INACTIVE;", i.name))
            Next
            AutoManageTPS = False
            ' Half the processor count, at least 2: 8 processors give 4, while 2 processors give
            ' CInt(1.0) = 1 and thus 2.
            workercount = Math.Max(CInt(Environment.ProcessorCount * 0.5), 2)
            #End Region
        Else
            ' Expands each pending row into its distinct date, stock and warehouse keys. A pending
            ' row carries either an invoice or a credit-note number, so the coalesces pick
            ' whichever side joined, and the warehouse falls back from line to header as in the
            ' merge queries.
            sql = <sql>
select distinct
coalesce(INV_INVOICE.INVOICEDATE,INV_CREDITNOTE.CREDITNOTEDATE) as datum,
coalesce(INV_INVOICE_DETAIL.stockno,INV_CREDITNOTE_DETAIL.stockno) as stockno,
coalesce(
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO),
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO)
         ) as warehouseno
FROM
INV_SUMMARY_PENDING
left join INV_INVOICE on inv_invoice.invoiceno = INV_SUMMARY_PENDING.INVOICENO
left join INV_CREDITNOTE on INV_CREDITNOTE.CREDITNOTENO = INV_SUMMARY_PENDING.CREDITNOTENO
left join INV_INVOICE_DETAIL on INV_INVOICE_DETAIL.invoiceno = INV_SUMMARY_PENDING.INVOICENO
left join INV_CREDITNOTE_DETAIL on INV_CREDITNOTE_DETAIL.CREDITNOTENO = INV_SUMMARY_PENDING.CREDITNOTENO
                      </sql>.Value
        End If

        Try
        Me.ReportProgressBeforeExecute(1, "Calculating todo...")

        Dim todos As List(Of ToDo) = ddx.getSQLvaluesInto(Of ToDo)(sql, Nothing)

        ' Returns before queueing and leaves INV_SUMMARY_PENDING untouched; the Finally block
        ' still runs.
        If todos.Count = 0 Then Return

        ' The queue is filled and marked finished before MyBase.Run starts processing it.
        Me.AddRange(todos, True)
        Me.ItemQueueFinishedAdding = True

        MyBase.Run(ddx)

        Me.ReportProgressBeforeExecute(99, "Updating pending...")
        ' Deletes the snapshot in inclusive Lower to Upper primary-key ranges, which takes fewer
        ' statements than one delete per key.
        Dim ranges As List(Of Utils.ContiguousNumberRange) = Utils.ListOfPksToContiguousRanges(rowsInSummaryPendingPks)

        For Each r In ranges
            ddx.runSQL("delete from INV_SUMMARY_PENDING WHERE INVSUMMARYPENDING_NO >= @lowerpk AND INVSUMMARYPENDING_NO <= @upperpk", _
                       New With {.lowerpk = r.Lower, .upperpk = r.Upper})
        Next

        Finally
        If _reset Then
            Me.ReportProgressBeforeExecute(99, "Updating Indexes...")
            Dim ddsync As New DataSchema.ddSync
            Dim table = ddsync.GetTableByName("inv_summary_day")
            For Each i In table._indexes
                ddx.runSQL(String.Format("ALTER INDEX {0} ACTIVE;", i.name))
            Next
        End If
        End Try
    End Sub

    Public Class ToDo
        Public Property Datum As Date
        Public Property StockNo As Integer
        Public Property WarehouseNo As Integer
    End Class


    ''' <summary>
    ''' In reset mode each item recomputes a whole date; otherwise each item recomputes one date,
    ''' stock and warehouse key.
    ''' </summary>
    Public Overrides Sub ProcessItem(ddx As melredor.MelreDorContext, itg As ToDo)
        If _reset Then
            ProcessItemPerDatum(ddx, itg)
        Else
            ProcessItemPerDateStocknoWarehouseno(ddx, itg)
        End If
    End Sub
    ''' <summary>
    ''' Recomputes one date, stock and warehouse key and merges it into inv_summary_day, updating
    ''' the existing row or inserting a new one with year, month and day split out. Invoice quantity
    ''' is line quantity times unit_quantity, negated for returns. Credit-note quantity counts
    ''' positive for returns and negative otherwise, and credit-note turnover is negated. Example
    ''' invoice line: 2 units of unit_quantity 6 at cost 1.5 with total 30 gives quantity 12,
    ''' turnover 30 and profit 30 - 18 = 12.
    ''' </summary>
    Private Sub ProcessItemPerDateStocknoWarehouseno(ddx As melredor.MelreDorContext, itg As ToDo)
        ' Credit-note profit is cost minus line total, the negation of the invoice formula, and is
        ' not rounded per line as the invoice side is. A key with no lines left yields no source
        ' row, so the merge leaves an existing row unchanged.
        Dim sql As String = <sql>
merge into inv_summary_day
        using
(

 select year_,month_,day_,datum,stockno,warehouseno,
 sum(quantity) as quantity,
 sum(turnover) as turnover,
 sum(profit) as profit
 from
 (  
  select
  extract(year from INVOICEDATE) as year_,
  extract(month from INVOICEDATE) as month_,
  extract(day from INVOICEDATE) as day_,
  INVOICEDATE as datum,  
  sum(cast(INV_INVOICE_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.unit_quantity * iif(INV_INVOICE_DETAIL.IS_RETURN=1,-1,1)) as quantity,
  sum(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC) as turnover,
  sum(
Round(CAST(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC AS DOUBLE PRECISION) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) * INV_INVOICE_DETAIL.QUANTITY * INV_INVOICE_DETAIL.COSTPRICE), 2)
) AS profit,
    INV_INVOICE_DETAIL.stockno,
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) as warehouseno
  
from
inv_invoice
inner join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = inv_invoice.INVOICENO)
inner JOIN STOCK_UNIT_PRICE ON INV_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO

where
INVOICEDATE = @datum
AND INV_INVOICE_DETAIL.stockno = @stockno
AND coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) = @warehouseno

group by
    INV_INVOICE_DETAIL.stockno,
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO),
    INVOICEDATE

UNION ALL

select
  extract(year from CREDITNOTEDATE) as year_,
  extract(month from CREDITNOTEDATE) as month_,
  extract(day from CREDITNOTEDATE) as day_,
  CREDITNOTEDATE as datum,  
sum(INV_CREDITNOTE_DETAIL.QUANTITY* cast(STOCK_UNIT_PRICE.unit_quantity as double precision)* iif(INV_CREDITNOTE_DETAIL.IS_RETURN=1,1,-1)) as quantity,
sum(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC * -1) as turnover,
sum(
  (cast(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC as DOUBLE PRECISION) * -1) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as DOUBLE PRECISION) * INV_CREDITNOTE_DETAIL.QUANTITY * INV_CREDITNOTE_DETAIL.COSTPRICE * -1) 
) AS profit,
    INV_CREDITNOTE_DETAIL.stockno,
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) as warehouseno
  
from
INV_CREDITNOTE
inner join INV_CREDITNOTE_DETAIL on (INV_CREDITNOTE_DETAIL.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)
inner JOIN STOCK_UNIT_PRICE ON INV_CREDITNOTE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO

where
CREDITNOTEDATE = @datum
AND INV_CREDITNOTE_DETAIL.stockno = @stockno
AND coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) = @warehouseno

group by
    INV_CREDITNOTE_DETAIL.stockno,
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO),
    CREDITNOTEDATE
    )
group by year_,month_,day_,datum,stockno,warehouseno

)as D
        on (inv_summary_day.datum = D.datum AND inv_summary_day.stockno = D.stockno AND inv_summary_day.warehouseno = D.warehouseno)
        when matched then update set quantity = D.quantity,turnover=D.turnover,profit=D.profit
        when not matched then insert (year_,month_,day_,datum,quantity,turnover,profit,stockno,warehouseno) values (D.year_,D.month_,D.day_,D.datum,D.quantity,D.turnover,D.profit,D.stockno,D.warehouseno)

              </sql>.Value

        ddx.runSQL(sql, itg)

    End Sub
    ''' <summary>
    ''' Runs the same merge as above but for every stock and warehouse on one date; it is used in
    ''' rebuild mode after the table has been emptied.
    ''' </summary>
    Private Sub ProcessItemPerDatum(ddx As melredor.MelreDorContext, itg As ToDo)
        Dim sql As String = <sql>
merge into inv_summary_day
        using
(

 select year_,month_,day_,datum,stockno,warehouseno,
 sum(quantity) as quantity,
 sum(turnover) as turnover,
 sum(profit) as profit
 from
 (  
  select
  extract(year from INVOICEDATE) as year_,
  extract(month from INVOICEDATE) as month_,
  extract(day from INVOICEDATE) as day_,
  INVOICEDATE as datum,  
  sum(cast(INV_INVOICE_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.unit_quantity * iif(INV_INVOICE_DETAIL.IS_RETURN=1,-1,1)) as quantity,
  sum(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC) as turnover,
  sum(
Round(CAST(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC AS DOUBLE PRECISION) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) * INV_INVOICE_DETAIL.QUANTITY * INV_INVOICE_DETAIL.COSTPRICE), 2)
) AS profit,
    INV_INVOICE_DETAIL.stockno,
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) as warehouseno
  
from
inv_invoice
inner join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = inv_invoice.INVOICENO)
inner JOIN STOCK_UNIT_PRICE ON INV_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO

where
INVOICEDATE = @datum

group by
    INV_INVOICE_DETAIL.stockno,
    coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO),
    INVOICEDATE

UNION ALL

select
  extract(year from CREDITNOTEDATE) as year_,
  extract(month from CREDITNOTEDATE) as month_,
  extract(day from CREDITNOTEDATE) as day_,
  CREDITNOTEDATE as datum,  
sum(INV_CREDITNOTE_DETAIL.QUANTITY* cast(STOCK_UNIT_PRICE.unit_quantity as double precision)* iif(INV_CREDITNOTE_DETAIL.IS_RETURN=1,1,-1)) as quantity,
sum(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC * -1) as turnover,
sum(
  (cast(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC as DOUBLE PRECISION) * -1) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as DOUBLE PRECISION) * INV_CREDITNOTE_DETAIL.QUANTITY * INV_CREDITNOTE_DETAIL.COSTPRICE * -1) 
) AS profit,
    INV_CREDITNOTE_DETAIL.stockno,
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) as warehouseno
  
from
INV_CREDITNOTE
inner join INV_CREDITNOTE_DETAIL on (INV_CREDITNOTE_DETAIL.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)
inner JOIN STOCK_UNIT_PRICE ON INV_CREDITNOTE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO

where
CREDITNOTEDATE = @datum

group by
    INV_CREDITNOTE_DETAIL.stockno,
    coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO),
    CREDITNOTEDATE
    )
group by year_,month_,day_,datum,stockno,warehouseno

)as D
        on (inv_summary_day.datum = D.datum AND inv_summary_day.stockno = D.stockno AND inv_summary_day.warehouseno = D.warehouseno)
        when matched then update set quantity = D.quantity,turnover=D.turnover,profit=D.profit
        when not matched then insert (year_,month_,day_,datum,quantity,turnover,profit,stockno,warehouseno) values (D.year_,D.month_,D.day_,D.datum,D.quantity,D.turnover,D.profit,D.stockno,D.warehouseno)

              </sql>.Value

        ' A DatabaseConstraintException is retried once with the same statement, which
        ' re-evaluates the match against the rows present by then; a second failure propagates to
        ' the caller.
        Try
            ddx.runSQL(sql, itg)
        Catch ex As DatabaseConstraintException
            ddx.runSQL(sql, itg)
        End Try

    End Sub


End Class
End Namespace
