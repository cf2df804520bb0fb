' Keeps one summary row per stock item in STOCK_GLOBAL_LEVEL. The row holds on-hand, reserved and
' available quantities taken from Stmaster, the last goods receiving and warehouse transfer
' numbers, the earliest open purchase order ETA and the sales order shortfall.
' Stock_Global_Level.Update rebuilds one row. The updater task feeds it stock numbers that lack a
' row or appear in the event log. The subscriber class registers table events and maps pending log
' rows to stock numbers; its Process rebuilds those items and deletes the handled log rows in one
' transaction.
Namespace Stock
Public Class Stock_Global_Level
    Inherits DD.Stock.Stock_Global_Level

    Public Shared Function GetAllStocknos(ddx As MelreDorContext) As List(Of Integer)
        Return ddx.getSQLScalarValuesInteger("select stockno from stmaster", Nothing)
    End Function


    ''' <summary>
    ''' The left join keeps stock items with no summary row, and the null GLOBALLEVELNO selects
    ''' exactly those.
    ''' </summary>
    Public Shared Function GetMissingStocknos(ddx As MelreDorContext) As List(Of Integer)
        Return ddx.getSQLScalarValuesInteger(
            <sql>
select stmaster.stockno from stmaster
left join STOCK_GLOBAL_LEVEL on (STOCK_GLOBAL_LEVEL.STOCKNO = stmaster.STOCKNO)
where STOCK_GLOBAL_LEVEL.GLOBALLEVELNO is null
                                                 </sql>.Value, Nothing)
    End Function

    ''' <summary>
    ''' When duplicates exist, the newest row by c_modified is returned. When none exists, Update
    ''' builds the row and the query runs again.
    ''' </summary>
    Public Shared Function GetOrCreate(ddx As MelreDorContext, stockno As Integer) As Stock_Global_Level
        Dim q As New MelreDorQuery(Of Stock_Global_Level)(ddx)
        q.AddWhere("stockno", stockno)
        q.AddOrderBy("c_modified DESC")
        q.Run()
        If q.List.Count >= 1 Then Return q.List.First
        Update(ddx, stockno)
        Return GetOrCreate(ddx, stockno)
    End Function

    Shared Sub Update(ddx As MelreDorContext, stockno As Integer)
        ' For an Integer, comparing with Nothing tests for 0, so stock number 0 is skipped.
        If stockno = Nothing Then Exit Sub
        ' The CTEs compute, per stock number, four values. The first two are the highest goods
        ' receiving and transfer order numbers the item appears on. The third is the earliest ETA
        ' among purchase orders that are ordered, not arrived, not cancelled and still have
        ' unarrived quantity. The fourth is the open sales quantity not invoiced, cancelled or
        ' allocated, times the unit's quantity: ordered 10, invoiced 2, allocated 3 and on-order
        ' allocated 1 with unit quantity 6 gives (10-2-0-1-3)*6 = 24. Absent parts leave nulls,
        ' and the shortfall falls back to 0.
        Dim sql As String = <sql>
with item_last_grv as (
select stockno,max(ST_GOODS_RECEIVING_DETAIL.grvno) as grvno 
from ST_GOODS_RECEIVING_DETAIL
group by stockno
),
item_last_wto as (
select stockno,max(STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO) as orderno 
from STOCK_WH_TRANSFER_ORDER_DETAIL
group by stockno
),
pordereta as  (
SELECT
st_order_detail.stockno,
  min(ST_ORDER.ESTIMATED_TIME_ARRIVAL) as min_eta
FROM
  ST_ORDER
  left JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
WHERE
  ST_ORDER.IS_ORDERED = 1         
and 
st_order.is_arrived = 0
and ST_ORDER.IS_CANCELLED = 0
AND ST_ORDER.ESTIMATED_TIME_ARRIVAL is not null
and
  ST_ORDER_DETAIL.QUANTITY &lt;&gt; ST_ORDER_DETAIL.QUANTITY_ARRIVED
GROUP BY st_order_detail.stockno  
  ), 
global_shortfall as (
select
QU_SALES_ORDER_DETAIL.stockno,
coalesce(sum(
(cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) - QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED - QU_SALES_ORDER_DETAIL.QUANTITY_CANCELLED - QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED - QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) * STOCK_UNIT_PRICE.UNIT_QUANTITY
),0) 
as qty_shortfall
FROM
QU_SALES_ORDER_DETAIL
inner JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
inner join QU_SALES_ORDER on (QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
WHERE IS_COMPLETE = 0 AND IS_CANCELLED = 0
GROUP BY
QU_SALES_ORDER_DETAIL.stockno
)

select 
stmaster.stockno,
item_last_grv.grvno as last_grvno,
item_last_wto.orderno as last_wtono,
pordereta.min_eta as purchase_order_first_eta,
coalesce(global_shortfall.qty_shortfall,0) as salesorder_shortfall_byalloc
from
stmaster
left join item_last_grv on item_last_grv.stockno = stmaster.stockno 
left join item_last_wto on item_last_wto.stockno = stmaster.stockno
left join pordereta on pordereta.stockno = stmaster.stockno
left join global_shortfall on global_shortfall.stockno = stmaster.stockno
WHERE stmaster.stockno = @stockno

                      </sql>.Value.Trim
        Dim rows = ddx.getSQLvalues(sql, New With {.stockno = stockno})
        ' No row means the stock number is not in stmaster, so nothing is written.
        If rows.Count = 0 Then Exit Sub
        Dim row = rows.First
        Dim q As New MelreDorQuery(Of Stock_Global_Level)(ddx)
        q.AddWhere("stockno", stockno)
        q.AddOrderBy("c_modified DESC")
        q.Run()
        Dim ilg As Stock_Global_Level = Nothing
        If q.List.Count = 0 Then
            ilg = New Stock_Global_Level
            ilg.stockno = stockno
        ElseIf q.List.Count = 1 Then
            ilg = q.List.First
        ElseIf q.List.Count > 1 Then
            ' The query sorts by c_modified descending, so the newest row is kept and the older
            ' duplicates are deleted, leaving one row for later reads.
            ilg = q.List.First
            q.List.Remove(ilg)
            For Each s In q.List
                ddx.Delete(s)
            Next
        End If
        Dim stm = ddx.Load(Of Stmaster)(stockno)

        ilg.quantity_on_hand = stm.instock
        ilg.quantity_reserved = stm.stock_reserved
        ilg.quantity_available = stm.stock_available
        ilg.last_grvno = row("last_grvno")
        ilg.last_wtono = row("last_wtono")
        ilg.purchase_order_first_eta = row("purchase_order_first_eta")
        ilg.salesorder_shortfall_byalloc = row("salesorder_shortfall_byalloc")

        ddx.Save(ilg)
    End Sub

End Class


Public Class Stock_Global_LevelUpdater
    Inherits MultiConsumerTaskWithDB(Of Integer)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Stock Global Level Update"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        ddx.BeginSave(False, False, Nothing, Nothing)
        Dim missing = Stock_Global_Level.GetMissingStocknos(ddx)
        ' Pending numbers are read without deleting their log rows, so those rows remain for
        ' Process. A stock number can appear in both lists.
        missing.AddRange(StockGlobalLevelSubscriberUpdater.GetPendingStockNos(ddx))
        ddx.EndSave(False)
        AddRange(missing, True)
        MyBase.Run(ddx)
    End Sub

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, itg As Integer)
        Stock_Global_Level.Update(ddx, itg)
    End Sub
End Class


Public Class StockGlobalLevelSubscriberUpdater
    Inherits App.TableEventSubsciberBase

    ''' <summary>
    ''' Registers one subscription name on six tables. StockNosFromEventLog.From later walks the
    ''' subscriptions and picks a query by each one's target table.
    ''' </summary>
    Sub Install(ddx As MelreDorContext)
        Dim subname As String = "StockGlobalLevel"
        Register(ddx, "STMASTER", subname)
        Register(ddx, "STDETAIL", subname)
        Register(ddx, "STOCK_WH_TRANSFER_ORDER", subname)
        Register(ddx, "STOCK_WH_TRANSFER_ORDER_DETAIL", subname)
        Register(ddx, "ST_ORDER", subname)
        Register(ddx, "ST_ORDER_DETAIL", subname)

    End Sub


    ''' <summary>
    ''' A fresh instance is installed so its subscriptions are filled before reading. The log is
    ''' only read here, never deleted.
    ''' </summary>
    Shared Function GetPendingStockNos(ddx As MelreDorContext) As IEnumerable(Of Integer)
        Dim tl As New StockGlobalLevelSubscriberUpdater
        tl.Install(ddx)
        Dim se As New StockNosFromEventLog
        se.From(ddx, tl)
        Return se.stocknos
    End Function


    Shared Function GetPendingLogIds(ddx As MelreDorContext) As IEnumerable(Of Integer)
        Dim tl As New StockGlobalLevelSubscriberUpdater
        tl.Install(ddx)
        Dim se As New StockNosFromEventLog
        se.From(ddx, tl)
        Return se.logids
    End Function

    Public Class ProcessResult
        Public RowCount As Integer
        Public HasMoreToProcess As Boolean
    End Class

    ''' <summary>
    ''' Reads about maxrows log rows, rebuilds each affected item, deletes the rows read and
    ''' commits. Any exception rolls back, so no log row is deleted without its rebuild.
    ''' </summary>
    Function Process(ddx As MelreDorContext, Optional prg As Action(Of String) = Nothing, Optional maxrows As Integer = Integer.MaxValue) As ProcessResult

        If prg Is Nothing Then
            prg = Sub(m As String)
                  End Sub
        End If
        Try
            ddx.BeginSave(True, True, Nothing, Nothing)
            Dim se As New StockNosFromEventLog
            se.MaxRowCount = maxrows
            se.From(ddx, Me)

            Dim cnt = se.stocknos.Count
            Dim i = 0
            For Each sno In se.stocknos
                i += 1
                prg.Invoke(String.Format("{0} of {1}", i, cnt))
                Stock_Global_Level.Update(ddx, sno)
            Next
            ' Log ids are grouped into contiguous ranges so each range is removed with one DELETE
            ' instead of one per id.
            For Each lr In AppCore.Utils.ListOfPksToContiguousRanges(se.logids)
                ddx.runSQL("DELETE FROM Core_Event_Log WHERE log_id >= @log_id_from AND log_id <= @log_id_to", New With {.log_id_from = lr.Lower, .log_id_to = lr.Upper})
            Next
            ddx.EndSave(True)
            ' With maxrows 500, reading 501 rows gives true and reading 200 gives false, so
            ' callers can repeat until it turns false.
            Return New ProcessResult With {.RowCount = se.rowcount, .HasMoreToProcess = se.rowcount >= maxrows}
        Catch dex As DatabaseDeadlockException
            ddx.RollbackTransaction()
            Throw
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Gathers pending stock numbers and log ids. stocknos is a set, so an item touched by many
    ''' events is rebuilt once, while rowcount counts event rows read.
    ''' </summary>
    Private Class StockNosFromEventLog
        Public stocknos As New HashSet(Of Integer)
        Public logids As New List(Of Integer)
        Public rowcount As Integer
        Public MaxRowCount As Integer = Integer.MaxValue
        Sub From(ddx As MelreDorContext, other As App.TableEventSubsciberBase)
            For Each l In other.subscriptions
                If l.target_table = "STDETAIL" Then AddFromStDetail(ddx, l.sub_id)
                If l.target_table = "STMASTER" Then AddFromStMaster(ddx, l.sub_id)
                If l.target_table = "STOCK_WH_TRANSFER_ORDER_DETAIL" Then AddFromWTODetail(ddx, l.sub_id)
                If l.target_table = "STOCK_WH_TRANSFER_ORDER" Then AddFromWTO(ddx, l.sub_id)
                If l.target_table = "ST_ORDER" Then AddFromPurchaseOrder(ddx, l.sub_id)
                If l.target_table = "ST_ORDER_DETAIL" Then AddFromPurchaseOrderDetail(ddx, l.sub_id)
            Next
        End Sub

        Public Sub AddFromPurchaseOrderDetail(ddx As MelreDorContext, sub_id As Integer)
            Dim sql As String = <sql>
select 
CORE_EVENT_LOG.log_id,
ST_ORDER_DETAIL.stockno 
from CORE_EVENT_LOG
left join ST_ORDER_DETAIL on ST_ORDER_DETAIL.ORDERDETAILNO = CORE_EVENT_LOG.pk    
where sub_id = @sub_id
                          </sql>.Value
            AddFromStandardSQL(ddx, sub_id, sql)
        End Sub

        ''' <summary>
        ''' The log key is an order number, so one event yields a row for every detail line of that
        ''' order.
        ''' </summary>
        Public Sub AddFromPurchaseOrder(ddx As MelreDorContext, sub_id As Integer)
            Dim sql As String = <sql>
select 
CORE_EVENT_LOG.log_id,
ST_ORDER_DETAIL.stockno 
from CORE_EVENT_LOG
left join ST_ORDER ON ST_ORDER.ORDERNO = CORE_EVENT_LOG.pk
left join ST_ORDER_DETAIL on ST_ORDER_DETAIL.ORDERNO = ST_ORDER.orderno  
where sub_id = @sub_id
                          </sql>.Value
            AddFromStandardSQL(ddx, sub_id, sql)

        End Sub

        Public Sub AddFromWTO(ddx As MelreDorContext, sub_id As Integer)
            Dim sql As String = <sql>
select 
CORE_EVENT_LOG.log_id,
STOCK_WH_TRANSFER_ORDER_DETAIL.stockno 
from CORE_EVENT_LOG
left join STOCK_WH_TRANSFER_ORDER ON STOCK_WH_TRANSFER_ORDER.orderno = CORE_EVENT_LOG.pk
left join STOCK_WH_TRANSFER_ORDER_DETAIL on STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.orderno  
where sub_id = @sub_id
                          </sql>.Value
            AddFromStandardSQL(ddx, sub_id, sql)
        End Sub

        Public Sub AddFromWTODetail(ddx As MelreDorContext, sub_id As Integer)
            Dim sql As String = <sql>
                              select 
CORE_EVENT_LOG.log_id,
STOCK_WH_TRANSFER_ORDER_DETAIL.stockno 
from CORE_EVENT_LOG
left join STOCK_WH_TRANSFER_ORDER_DETAIL on STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERDETAILNO = CORE_EVENT_LOG.pk 
where sub_id = @sub_id
                          </sql>.Value
            AddFromStandardSQL(ddx, sub_id, sql)
        End Sub

        ''' <summary>
        ''' Rows are taken until rowcount exceeds MaxRowCount. With a cap of 2 and rows for logs 7,
        ''' 8, 9, 9, the third row sets capped, and the fourth is still taken because log 9 is
        ''' already listed, so an event's lines stay together. capped is local to each call but
        ''' rowcount is shared, so each later subscription takes one new row before capping again.
        ''' </summary>
        Private Sub AddFromStandardSQL(ddx As MelreDorContext, sub_id As Integer, sql As String)
            Dim rows = ddx.getSQLvalues(sql, New With {.sub_id = sub_id})
            Dim capped As Boolean = False
            For Each l In rows
                If capped Then
                    ' Past the cap, only the remaining lines of events already read are taken.
                    If logids.Contains(CInt(l("log_id"))) Then stocknos.Add(l("stockno"))
                    Continue For
                End If
                logids.Add(l("log_id"))
                stocknos.Add(l("stockno"))
                rowcount += 1
                If (rowcount > MaxRowCount) Then capped = True
            Next
        End Sub

        Public Sub AddFromStDetail(ddx As MelreDorContext, sub_id As Integer)
            Dim sql As String = <sql>
select 
CORE_EVENT_LOG.log_id,
stdetail.stockno 
from CORE_EVENT_LOG
left join STDETAIL on STDETAIL.DETAILNO = CORE_EVENT_LOG.pk 
where sub_id = @sub_id
                      </sql>.Value
            AddFromStandardSQL(ddx, sub_id, sql)

        End Sub

        ''' <summary>
        ''' The log key here is the stock number itself, so no join is needed.
        ''' </summary>
        Public Sub AddFromStMaster(ddx As MelreDorContext, sub_id As Integer)
            Dim sql As String = <sql>
select 
CORE_EVENT_LOG.log_id,
CORE_EVENT_LOG.pk as stockno 
from CORE_EVENT_LOG
where sub_id = @sub_id
                      </sql>.Value
            AddFromStandardSQL(ddx, sub_id, sql)
        End Sub

    End Class


End Class

End Namespace
