' Keeps stock movement rows (Stdetail) and a per-day summary of their quantities in step. Rows are
' checked and stamped before save, and they travel between databases as dictionaries in which
' stock and unit keys are replaced by transport IDs. StDetailSummary reads
' stdetail_summary_pending to find (day, stockno) pairs, queues them as WorkItems, and the base
' task hands each one to ProcessItem. In reset mode it instead empties stdetail_summary_day,
' restarts its sequence and disables its indexes. It then rebuilds the table one stock number at a
' time and re-enables the indexes in a Finally block.
Imports DDbase

Namespace Stock
Public Class Stdetail
    Inherits melredor.DD.Stock.Stdetail
    Implements ITransportable
    Implements ITransportableDictionary

    Public Sub New()
        ' editdate is stamped when the object is created, so the save handler only fills it when
        ' it has been cleared to Nothing.
        editdate = Date.Now
    End Sub

    ''' <summary>
    ''' The context stored here is used later by the save handler (for the user number) and by
    ''' transport loading (for key lookups), so Init has to run before either of them.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Me.stdate = Date.Today
    End Sub

    Public Property __AvgCostMoment As Decimal
    Public Property __SOHMoment As Decimal

    Public ReadOnly Property CostExt As Decimal
        Get
            ' Multiplies qty by costprice without any unit conversion; for example, qty 3 at
            ' costprice 2.50 gives 7.50.
            Return qty * costprice
        End Get
    End Property

    Public Function IsValid() As Boolean
        ' Stops at the first failed check, so at most one column error is set per call, and the
        ' order of the checks decides which one is reported. A debit or credit of zero passes;
        ' only negative values fail.
        ClearErrors()

        If Not auditno.HasValue Then SetColumnError("auditno", "AuditNo Required") : Return False
        If Not branchno.HasValue Then SetColumnError("branchno", "branchno Required") : Return False
        If Not warehouseno.HasValue Then SetColumnError("warehouseno", "warehouseno Required") : Return False
        If Not stockno.HasValue Then SetColumnError("stockno", "stockno Required") : Return False
        If module_ Is Nothing Then SetColumnError("module_", "Module Required") : Return False
        If Not unitno.HasValue Then SetColumnError("unitno", "Unit Required") : Return False
        If Not stdate.HasValue Then SetColumnError("stdate", "Date Required") : Return False

        If debit < 0 Then SetColumnError("debit", "debit can not be negative") : Return False
        If credit < 0 Then SetColumnError("credit", "credit can not be negative") : Return False

        Return True
    End Function

    Private Sub Stdetail_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        ' An invalid row aborts the save with the error text. editdate and usereditno are only
        ' filled when blank, so any value already set is kept.
        If Not Me.IsValid Then Throw New InvalidBizException(String.Format("StDetail {0}", Me.Error))
        If editdate Is Nothing Then editdate = Date.Now
        If usereditno Is Nothing Then usereditno = _ddx.Application.UserLoggedInNo
    End Sub

    Function TransportID() As String Implements ITransportable.TransportID
        ' Joins auditno, detailno and stockno with dots; for example, audit 12, detail 3 and stock
        ' 450 give "12.3.450".
        Return String.Format("{0}.{1}.{2}", Me.auditno, Me.detailno, Me.stockno)
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return Nothing
    End Function

    Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        ' Stock and unit are sent as their own transport IDs rather than local numbers, because
        ' local keys differ between databases.
        Dim ret = TransportDictionary(Of Stdetail)(Me)
        ret("[stock.id]") = Me.Stock.TransportID
        ret("[unit.id]") = Me.Unit.TransportID
        Return ret
    End Function

    Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        BaseLoadFromTransportableDictionary(Of Stdetail)(Me, d)

        ' Turns the transported stock and unit IDs back into this database's keys through _ddx, so
        ' Init must have set the context first.
        Me.stockno = New Stmaster().GetLocalIDByTransportID(_ddx, d("[stock.id]"))
        Me.unitno = New Stock_Unit_Price().GetLocalIDByTransportID(_ddx, d("[unit.id]"))
    End Sub

End Class

Public Class Stdetail_Summary_Day
    Inherits DD.Stock.Stdetail_Summary_Day
End Class

Public Class StDetailSummary
    Inherits MultiConsumerTaskWithDB(Of StDetailSummary.WorkItem)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "StDetail Summary"
        End Get
    End Property

    ''' <summary>
    ''' Chooses the mode for the whole task: both Run and ProcessItem branch on it.
    ''' </summary>
    Dim _reset As Boolean = False

    Sub New(Optional Reset As Boolean = False)
        _reset = Reset
    End Sub

    ''' <summary>
    ''' When importing, you do a rebuild at the end anyway so Pending count would include blanks too.
    ''' This counts those that actually have a stockno
    ''' </summary>
    Public Shared Function PendingCount(ddx As MelreDorContext, stockno As Integer) As Integer
        ' Counts pending rows rather than distinct days, so several pending rows for the same day
        ' each add one. It returns 0 when the query yields no value.
        Dim ret = ddx.getSQLvalueInt("select count(*) from stdetail_summary_pending where datum is not null AND stockno = @stockno", New With {stockno})
        If ret.HasValue Then Return ret.Value
        Return 0
    End Function
    Public Shared Function PendingCountAll(ddx As MelreDorContext) As Integer
        ' Same count as PendingCount across all stock numbers, skipping rows whose stockno is
        ' null.
        Dim ret = ddx.getSQLvalueInt("select count(*) from stdetail_summary_pending where datum is not null AND stockno is not null")
        If ret.HasValue Then Return ret.Value
        Return 0
    End Function

    Public Class WorkItem
        ''' <summary>
        ''' In reset mode the planning query selects only STOCKNO, so datum keeps its default value
        ''' and only stockno is used.
        ''' </summary>
        Public Property stockno As Integer
        Public Property datum As Date
    End Class

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, itg As WorkItem)
        ' Reset rebuilds every day for the stock number; normal mode recomputes only the single
        ' day in the item.
        If _reset Then
            ResetSummarizeStockno(ddx, itg.stockno)
        Else
            SummarizeStocknoDay(ddx, itg)
        End If
    End Sub

    Public Sub RunForStockno(ddx As MelreDorContext, stockno As Integer)


        ' Runs on the calling thread without the task queue, making one SummarizeStocknoDay call
        ' per distinct pending day for this stock.
        Dim SQL = _
<sql>select 
datum,stockno
FROM
stdetail_summary_pending
where datum is not null AND stockno = @stockno
group by datum,stockno
</sql>.Value

        Dim lst As List(Of WorkItem) = ddx.getSQLvaluesInto(Of WorkItem)(SQL, New With {stockno})
        If lst.Count = 0 Then Return

        For Each itg In lst
            SummarizeStocknoDay(ddx, itg)
        Next
    End Sub

    ''' <summary>
    ''' Processes pending days that have been updated and recalculates them + touched amounts.
    ''' When doing a reset, all days are recalculated.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)

        Dim SQL As String

        ' The order matters: the key sequence is restarted inside its own save, then the summary
        ' rows are deleted, then the indexes are deactivated so the bulk inserts from
        ' ResetSummarizeStockno do not maintain them row by row.
        If _reset Then
            ReportProgressBeforeExecute(1, "Suspending Indexes...")
            Dim sync = New DataSchema.ddSync()
            Dim tbl = sync.GetTableByName("stdetail_summary_day")

            ddx.BeginSave(True, False, Nothing, Nothing)
            ddx.runSQL(String.Format("alter sequence {0} restart with 1", tbl._primarykeycolumn.generatorName))
            ddx.EndSave(False)
            ddx.runSQL("DELETE FROM stdetail_summary_day")

            For Each i In tbl._indexes
                ddx.runSQL(String.Format("ALTER INDEX {0} INACTIVE;", i.name))
            Next

            ' Reset plans one work item for each distinct stock number that has movement rows.
            SQL =
<sql>
select distinct STOCKNO from STDETAIL
</sql>.Value
        Else
            ' Grouping turns many pending rows for the same day and stock into a single work item.
            SQL =
<sql>select 
datum,stockno
FROM
stdetail_summary_pending
where datum is not null AND stockno is not null      
group by datum,stockno
</sql>.Value
        End If

        ReportProgressBeforeExecute(1, "Planning...")
        Try
        Dim lst As List(Of WorkItem) = ddx.getSQLvaluesInto(Of WorkItem)(SQL, Nothing)
        ' Returning here still runs the Finally block, so a reset with no stock rows still
        ' re-enables the indexes.
        If lst.Count = 0 Then Return

        For Each i In lst
            Me.Add(i)
        Next
        ' Set only after every item has been added and before the base run starts consuming them.
        ItemQueueFinishedAdding = True
        MyBase.Run(ddx)

        Finally
        ' Runs even when the rebuild throws, so the indexes disabled above are always switched
        ' back on.
        If _reset Then
            ReportProgressBeforeExecute(99, "Updating Indexes...")
            Dim sync = New DataSchema.ddSync()
            Dim tbl = sync.GetTableByName("stdetail_summary_day")

            For Each i In tbl._indexes
                ddx.runSQL(String.Format("ALTER INDEX {0} ACTIVE;", i.name))
            Next
        End If
        End Try
    End Sub


    Private Sub ResetSummarizeStockno(ddx As MelreDorContext, stockno As Integer)
        ' Quantity is stored in base units: each qty is multiplied by its unit's UNIT_QUANTITY.
        ' For example, 2 units of 12 plus 5 units of 1 on the same day, warehouse and module give
        ' 29. Movement rows whose unit has no matching STOCK_UNIT_PRICE row are dropped by the
        ' inner join.
        Dim SQL =
<sql>
INSERT into
stdetail_summary_day
(year_,month_,day_,datum,quantity,stockno,warehouseno,module)
select
  extract(year from STDATE) as year_,
  extract(month from STDATE) as month_,
  extract(day from STDATE) as day_,
  STDATE as datum,  
  coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as quantity,
  stdetail.stockno,
  stdetail.WAREHOUSENO,
  stdetail.MODULE
    
from
stdetail
INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO AND stdetail.stockno = STOCK_UNIT_PRICE.stockno

where
stdetail.stockno = @stockno

group by
    stdetail.stockno,
    stdetail.WAREHOUSENO,
    STDATE,
    stdetail.MODULE
    
              </sql>.Value

        Try
            ' A constraint violation here is raised again as a DatabaseDeadlockException, so
            ' callers see it as a concurrency conflict rather than bad data.
            ddx.runSQL(SQL, New With {stockno})
        Catch ex As DatabaseConstraintException
            Throw New DatabaseDeadlockException("Summary Update", ex, "", Nothing)
        End Try

        ' Clears every pending row for the stock, including ones with a null datum, because the
        ' insert above has covered all of its days.
        ddx.runSQL("delete from stdetail_summary_pending where stockno=@stockno", New With {stockno})
    End Sub

    ''' <summary>
    ''' only call if not locked at the stock level.
    ''' handles fail on when merging (across-stock) and flagging is a bit finicky as each stockno can go across - more than one day per stockno
    ''' each call to this might touch one or more days.
    ''' </summary>
    Public Shared Sub SummarizeStocknoDay(ddx As MelreDorContext, itg As WorkItem)


        ' A warehouse and module with no movement rows left that day gives the merge below no source row, so existing
        ' summary rows would keep their old quantity; this zeroes them instead of deleting them.
        ddx.runSQL("UPDATE STDETAIL_SUMMARY_DAY SET QUANTITY = 0 WHERE stockno = @stockno AND datum = @datum AND QUANTITY <> 0 AND NOT EXISTS (select 1 FROM STDETAIL WHERE STDETAIL.STOCKNO = @stockno AND STDATE = @datum AND STDETAIL.WAREHOUSENO = STDETAIL_SUMMARY_DAY.WAREHOUSENO AND STDETAIL.MODULE = STDETAIL_SUMMARY_DAY.MODULE rows 1)", New With {itg.datum, itg.stockno})

        ' The pending keys are read before the merge, so only rows that existed at that point are
        ' deleted afterwards; rows added while this day is being merged stay pending for a later
        ' pass.
        Dim lst = ddx.getSQLScalarValuesInteger("SELECT summarypendingno from stdetail_summary_pending where datum=@datum AND stockno=@stockno", New With {itg.datum, itg.stockno})

        'stdetail table is partitioned into years with a union so unique constraint (Year,month,day,stockno,warehouseno,MODULE) for summary should work
        'otherwise we need to iterate over stdetail and then do an update /insert individually by year
        Dim SQL =
<sql>
        merge into stdetail_summary_day
        using 
        (
        select
          extract(year from STDATE) as year_,
          extract(month from STDATE) as month_,
          extract(day from STDATE) as day_,
          STDATE as datum,  
          coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as quantity,
          stdetail.stockno,
          stdetail.WAREHOUSENO,
          stdetail.MODULE

        from
        stdetail
        INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO AND stdetail.stockno = STOCK_UNIT_PRICE.stockno

        where
        STDATE = @datum
        AND
        stdetail.stockno = @stockno
        group by
            stdetail.stockno,
            stdetail.WAREHOUSENO,
            STDATE,
            stdetail.MODULE

        ) as D
        on (stdetail_summary_day.datum = D.datum AND stdetail_summary_day.stockno = D.stockno AND stdetail_summary_day.warehouseno = D.warehouseno AND stdetail_summary_day.MODULE = D.MODULE)
        when matched then update set quantity = D.quantity
        when not matched then insert (year_,month_,day_,datum,quantity,stockno,warehouseno,module) values (D.year_,D.month_,D.day_,D.datum,D.quantity,D.stockno,D.warehouseno,D.module)

                      </sql>.Value

        Try
            ' Updates the matching summary row for each warehouse and module on this day, or
            ' inserts one when none exists; the zeroing update above covers combinations that no
            ' longer have any movement rows.
            ddx.runSQL(SQL, New With {itg.datum, itg.stockno})
        Catch ex As DatabaseConstraintException
            Throw New DatabaseDeadlockException("Summary Update", ex, "", Nothing)
        End Try

        ' Each range deletes the pending rows between its Lower and Upper keys inclusive, with one
        ' statement per range instead of one per key.
        Dim ranges = AppCore.Utils.ListOfPksToContiguousRanges(lst)
        For Each rg In ranges
            ddx.runSQL("delete from stdetail_summary_pending where summarypendingno >= @lowerpk AND summarypendingno <= @upperpk", New With {.lowerpk = rg.Lower, .upperpk = rg.Upper})
        Next
    End Sub


End Class

Public Class Stdetail_Summary_Pending
    Inherits melredor.DD.Stock.Stdetail_Summary_Pending
End Class

End Namespace
