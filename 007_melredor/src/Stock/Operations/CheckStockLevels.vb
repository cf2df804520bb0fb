' Finds stock items whose INSTOCK disagrees with their transaction total or their warehouse total.
' Run queues the qualifying stock numbers with two workers in read-only mode. ProduceItem checks
' one item and returns its number when it is out of line. The two shared functions make a similar
' check in a single query, either over all items or per warehouse.
Namespace Stock.Operations

Public Class CheckStockLevels

    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, Integer?)

    Public Sub New()
        MyBase.IsReadOnly = True
        Me.AutoManageTPS = False
        Me.workercount = 2
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        Me.ReportProgress(0, "Get Stock List")

        ' Leaves out NSI, service and discount items, treating null flags as 0, and keeps only
        ' items that have at least one stdetail row.
        Dim res As List(Of Integer) = ddx.getSQLScalarValuesInteger("SELECT stockno FROM stmaster WHERE (NSIITEM = 0 or NSIITEM is null) and (SERVICEITEM = 0 OR SERVICEITEM is null) and (is_discount = 0 OR is_discount is null) and exists (SELECT stdetail.stockno FROM stdetail WHERE stdetail.stockno = stmaster.stockno rows 1)", Nothing)

        MyBase.AddRange(res, True)

        Me.ReportProgress(0, "Start")

        MyBase.Run(ddx)
    End Sub

    Public Overrides Function ProduceItem(ddx As MelreDorContext, stockno As Integer) As Integer?

        Dim sl As List(Of Integer)

        ' Transaction quantity is QTY times the unit's UNIT_QUANTITY. The left join gives a null
        ' product when the unit is missing, and SUM skips it. An item is returned when INSTOCK
        ' differs from either total by more than 0.01. For example, INSTOCK 10, transactions
        ' 4×2+2×1=10 and warehouses 9.5 is flagged.
        Dim sql As String = <sql><![CDATA[
with stock_count as (
select sm.stockno,sm.INSTOCK,
( 

SELECT
  Sum(cast(STDETAIL.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ) as sdqty
FROM
  STDETAIL
  left JOIN STOCK_UNIT_PRICE ON STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
WHERE
  stdetail.stockno = sm.stockno
  
) as sdqty,
(

SELECT
  Sum(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND) as whqty
FROM
  STOCK_WAREHOUSE_LEVEL        
WHERE STOCK_WAREHOUSE_LEVEL.STOCKNO = sm.stockno

) as wlqty
from stmaster as sm
)

select stockno from stock_count 
WHERE
stockno = @stockno
AND
(
abs(cast(INSTOCK as DECIMAL(18, 4)) - cast(coalesce(sdqty,0) as DECIMAL(18, 4))) > 0.01 
or
abs(cast(INSTOCK as DECIMAL(18, 4)) - cast(coalesce(wlqty,0) as DECIMAL(18, 4))) > 0.01 
)



]]></sql>.Value

        sl = ddx.getSQLScalarValuesInteger(sql, New With {.stockno = stockno})

        ' With no row, the function ends without a Return and yields Nothing, which means the item
        ' is in line.
        If sl.Count > 0 Then
            Return sl(0)
        End If

    End Function

    Public Shared Function LevelsNeededAllNoProgress(ddx As MelreDorContext) As List(Of Integer)

        ' Here the join also requires the unit price to belong to the same stock item. Items
        ' without transactions are included, so a nonzero INSTOCK with no stdetail rows is
        ' reported.
        Dim sql As String = <sql><![CDATA[
with stock_count as (
select sm.stockno,sm.INSTOCK,
( 

SELECT
  Sum(cast(STDETAIL.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ) as sdqty
FROM
  STDETAIL
  inner JOIN STOCK_UNIT_PRICE ON STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO and stdetail.stockno = STOCK_UNIT_PRICE.stockno
WHERE
  stdetail.stockno = sm.stockno
  
) as sdqty,
(

SELECT
  Sum(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND) as whqty
FROM
  STOCK_WAREHOUSE_LEVEL        
WHERE STOCK_WAREHOUSE_LEVEL.STOCKNO = sm.stockno

) as wlqty
from stmaster as sm
WHERE
(NSIITEM = 0 or NSIITEM is null) and (SERVICEITEM = 0 OR SERVICEITEM is null) and (is_discount = 0 OR is_discount is null) 
)

select stockno from stock_count 
WHERE
(
abs(cast(INSTOCK as DECIMAL(18, 4)) - cast(coalesce(sdqty,0) as DECIMAL(18, 4))) > 0.01 
or
abs(cast(INSTOCK as DECIMAL(18, 4)) - cast(coalesce(wlqty,0) as DECIMAL(18, 4))) > 0.01 
)



]]></sql>.Value

        LevelsNeededAllNoProgress = ddx.getSQLScalarValuesInteger(sql, Nothing)

    End Function

    Public Shared Function LevelsNeededAllWarehouseNoProgress(ddx As MelreDorContext) As List(Of Integer)

        ' Compares each item's per-warehouse transaction total with that warehouse's
        ' QUANTITY_ON_HAND, taken as 0 when missing. Each item is listed once if any warehouse
        ' differs by more than 0.01. Items without transactions have a null sdqty and are never
        ' listed.
        Dim sql As String = <sql><![CDATA[
with sd_count as (
SELECT
  STDETAIL.stockno,STDETAIL.warehouseno,Sum(cast(STDETAIL.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ) as sdqty
FROM
  STDETAIL
  inner JOIN STOCK_UNIT_PRICE ON STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO and stdetail.stockno = STOCK_UNIT_PRICE.stockno
group by STDETAIL.stockno,STDETAIL.warehouseno
)

select distinct sm.STOCKNO
from stmaster as sm
left join sd_count on sd_count.stockno = sm.stockno
left join STOCK_WAREHOUSE_LEVEL on STOCK_WAREHOUSE_LEVEL.stockno = sd_count.stockno AND STOCK_WAREHOUSE_LEVEL.warehouseno = sd_count.warehouseno
where 
(NSIITEM = 0 or NSIITEM is null) and (SERVICEITEM = 0 OR SERVICEITEM is null) and (is_discount = 0 OR is_discount is null)
AND
abs(cast(sdqty as DECIMAL(18, 4)) - cast(coalesce(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,0) as DECIMAL(18, 4))) > 0.01



]]></sql>.Value

        LevelsNeededAllWarehouseNoProgress = ddx.getSQLScalarValuesInteger(sql, Nothing)

    End Function


End Class

End Namespace
