Imports System.Linq
Imports System.Diagnostics
Imports AppCore

Namespace Stock.Forecasting
Public class Data

    Public Shared Function CreateDictionary(Of T, Tkey)(ByVal indata As IList(Of T), ByVal keyextractor As Func(Of T, Tkey)) As Dictionary(Of Tkey, T)
        Dim rs = New Dictionary(Of Tkey, T)
        For Each row In indata
            Dim key = keyextractor(row)
            rs(key) = row
        Next
        Return rs
    End Function

    Public Shared Function SalesDataForPeriodPerMonthPerCustomer(ddx As MelreDorContext, fromdate As DateTime, todate As DateTime, customerno As Integer) As DatapointList

        Dim rs = New DatapointList

        Dim SQL = <sql><![CDATA[
select
sum(rc) as rc,
y,
m,
coalesce(sum(qty),0) as qty,
months,
coalesce(sum(turnover),0) as turnover,
coalesce(sum(profit),0) as profit

from
(

-- Invoice

select 
count(*) as rc,
extract(year from INV_INVOICE.INVOICEDATE) as y,
extract(month from INV_INVOICE.INVOICEDATE) as m,
sum(cast(INV_INVOICE_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.unit_quantity* iif(INV_INVOICE_DETAIL.IS_RETURN=1,-1,1)) as qty,
datediff(month,INV_INVOICE.INVOICEDATE,CURRENT_DATE ) as months,
sum(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC) as turnover,
sum(
Round(CAST(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC AS DOUBLE PRECISION) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) * INV_INVOICE_DETAIL.QUANTITY * INV_INVOICE_DETAIL.COSTPRICE), 2)
) AS profit


from 
INV_INVOICE
INNER JOIN INV_INVOICE_DETAIL on INV_INVOICE.INVOICENO = INV_INVOICE_DETAIL.INVOICENO
INNER JOIN STOCK_UNIT_PRICE ON INV_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
where 
{invfilter}

group by
extract(year from INV_INVOICE.INVOICEDATE),
extract(month from INV_INVOICE.INVOICEDATE),
datediff(month,INV_INVOICE.INVOICEDATE,CURRENT_DATE )


UNION ALL

-- Credit Note
select 
count(*) as rc,
extract(year from INV_CREDITNOTE.CREDITNOTEDATE) as y,
extract(month from INV_CREDITNOTE.CREDITNOTEDATE) as m,
sum(cast(INV_CREDITNOTE_DETAIL.QUANTITY as DOUBLE PRECISION)*STOCK_UNIT_PRICE.unit_quantity)*-1 as qty,
datediff(month,INV_CREDITNOTE.CREDITNOTEDATE,CURRENT_DATE ) as months,
sum(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC * -1) as turnover,
sum(
  (cast(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC as DOUBLE PRECISION) * -1) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as DOUBLE PRECISION) * INV_CREDITNOTE_DETAIL.QUANTITY * INV_CREDITNOTE_DETAIL.COSTPRICE * -1) 
) AS profit

from 
INV_CREDITNOTE
INNER join INV_CREDITNOTE_DETAIL on INV_CREDITNOTE.CREDITNOTENO = INV_CREDITNOTE_DETAIL.CREDITNOTENO
INNER JOIN STOCK_UNIT_PRICE ON INV_CREDITNOTE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
where 
{crnfilter}

group by
extract(year from INV_CREDITNOTE.CREDITNOTEDATE),
extract(month from INV_CREDITNOTE.CREDITNOTEDATE),
datediff(month,INV_CREDITNOTE.CREDITNOTEDATE,CURRENT_DATE )
)
group by
y,
m,
months

              ]]></sql>.Value

        SQL = SQL.Replace("{invfilter}", "INV_INVOICE.INVOICEDATE >= @fromdate AND INV_INVOICE.INVOICEDATE <= @todate AND INV_INVOICE.custno = @custno")
        SQL = SQL.Replace("{crnfilter}", "INV_CREDITNOTE.CREDITNOTEDATE >= @fromdate AND INV_CREDITNOTE.CREDITNOTEDATE <= @todate AND INV_CREDITNOTE.custno = @custno")

        Dim q = ddx.getSQLvalues(SQL, New With {.fromdate = fromdate, .todate = todate, .custno = customerno})

        Dim count = 0
        Dim sales As Decimal


        For Each r In q
            Dim year = CType(r("y"), Int32)
            Dim month = CType(r("m"), Int32)

            sales = CType(r("turnover"), Decimal)

            Dim d As New DateTime(year, month, 1)
            count = Math.Abs(Utils.DateDiffInMonths(fromdate, d))

            Dim point = New Datapoint(count, sales)
            point.X_Label = String.Format("{0}-{1}", year, month)
            point.Datum = DateSerial(year, month, 1)



            point.Sales_Value = sales
            point.Sales_Profit = CType(r("profit"), Decimal)
            point.Sales_Units = CType(r("qty"), Decimal)

            rs.Add(point)
            count += 1

        Next

        rs.SortByX()
        rs.Enhance()

        Return rs

    End Function

    Public Class SalesDataForPeriodDataRow
        Public Property stockno As Integer
        Public Property rc As Integer

        Public Property qty As Decimal
        Public Property turnover As Decimal
        Public Property profit As Decimal

        Public Property costprice_avg As Decimal
        Public Property costprice_min As Decimal
        Public Property unitprice_incl_avg As Decimal
        Public Property unitprice_incl_min As Decimal


    End Class

    Public Shared Function SalesDataForPeriod(ddx As MelreDorContext, fromdate As DateTime, todate As DateTime, Optional warehouseno As Integer? = Nothing, Optional callback As Action(Of String) = Nothing) As List(Of SalesDataForPeriodDataRow)

        If callback Is Nothing Then callback = Sub(msg)
                                                   ' do nothing
                                               End Sub


        callback("Sales Data: Get Summary")


        Dim SQL = <sql><![CDATA[
SELECT 
coalesce(sum(QUANTITY),0) as qty,
coalesce(sum(turnover),0) as turnover,
coalesce(avg(costprice),0) as costprice_avg,
coalesce(min(costprice),0) as costprice_min,
coalesce(avg(unitprice_inc),0) as unitprice_incl_avg,
coalesce(min(unitprice_inc),0) as unitprice_incl_min,
stockno 
FROM (

SELECT
INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC*coalesce(INV_INVOICE.CURRENCY_ROE_DEFAULT,1) as turnover,
INV_INVOICE_DETAIL.QUANTITY * iif(INV_INVOICE_DETAIL.IS_RETURN=1,-1,1) as QUANTITY,
INV_INVOICE_DETAIL.COSTPRICE as COSTPRICE,
INV_INVOICE_DETAIL.UNITPRICE_INC,

INV_INVOICE_DETAIL.STOCKNO  
FROM
  INV_INVOICE_DETAIL
  INNER JOIN INV_INVOICE ON INV_INVOICE_DETAIL.INVOICENO = INV_INVOICE.INVOICENO

      
  WHERE INV_INVOICE.INVOICEDATE >= @fromdate and INV_INVOICE.INVOICEDATE <= @todate
  {invfilter}
                        
UNION ALL

SELECT
INV_CREDITNOTE_DETAIL.LINETOTAL_EXC * coalesce(INV_CREDITNOTE.CURRENCY_ROE_DEFAULT,1) * -1 as turnover,
INV_CREDITNOTE_DETAIL.QUANTITY * iif(INV_CREDITNOTE_DETAIL.IS_RETURN=1,1,-1) AS QUANTITY,
INV_CREDITNOTE_DETAIL.COSTPRICE AS COSTPRICE,
INV_CREDITNOTE_DETAIL.UNITPRICE_INC,
INV_CREDITNOTE_DETAIL.STOCKNO

FROM
  INV_CREDITNOTE_DETAIL
  INNER JOIN INV_CREDITNOTE ON INV_CREDITNOTE_DETAIL.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO
  
  WHERE INV_CREDITNOTE.CREDITNOTEDATE >= @fromdate and INV_CREDITNOTE.CREDITNOTEDATE <= @todate
  {crnfilter}
  
 
 ) GROUP BY stockno
]]></sql>.Value
        If warehouseno.HasValue Then
            SQL = SQL.Replace("{invfilter}", " AND coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) = @warehouseno")
            SQL = SQL.Replace("{crnfilter}", " AND coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) = @warehouseno")
        Else
            SQL = SQL.Replace("{invfilter}", "")
            SQL = SQL.Replace("{crnfilter}", "")
        End If


        Dim q = ddx.getSQLvalues(SQL, New With {.fromdate = fromdate, .todate = todate, .warehouseno = warehouseno})


        Dim sw = New Stopwatch
        sw.Start()

        Dim rs = New List(Of SalesDataForPeriodDataRow)

        callback("Sales Data: Assign")


        Dim total = q.Count
        Dim progress = 0

        For Each r In q

            progress += 1

            Dim ts = sw.Elapsed

            If ts.TotalMilliseconds > 200 Then
                callback(String.Format("Sales Data: Assign {2:n1}% {0} of {1} ", progress, total, Utils.PercentageOfTotal(progress, total)))
                sw.Restart()
            End If


            Dim item = New SalesDataForPeriodDataRow
            item.stockno = CType(r("stockno"), Int32)

            item.qty = CType(r("qty"), Decimal)
            item.turnover = CType(r("turnover"), Decimal)


            item.costprice_avg = CType(r("costprice_avg"), Decimal)
            item.costprice_min = CType(r("costprice_min"), Decimal)
            item.unitprice_incl_avg = CType(r("unitprice_incl_avg"), Decimal)
            item.unitprice_incl_min = CType(r("unitprice_incl_min"), Decimal)


            rs.Add(item)
        Next


        Return rs

    End Function

    Public Shared Function Retrieve(ddx As MelreDorContext, stockno As Integer, months As Integer, Optional warehouseno? As Integer = Nothing, Optional IncludeCurrentMonth As Boolean = False, Optional IncludePurchaseses As Boolean = False, Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As DatapointList

        Dim cachekey = Utils.cachekeybuild("Forecasting.Data.Retrieve", stockno, months, warehouseno, IncludeCurrentMonth, IncludePurchaseses)

        If cache IsNot Nothing AndAlso cache.CacheContains(cachekey) Then
            Dim val = cache.CacheGet(cachekey)
            Return New DatapointList(CType(val, IEnumerable(Of Datapoint)))
        End If


        Dim usedaytable = False
        Dim pendingrefreshcount = melredor.Invoice.InvoiceSummary.PendingCount(ddx)

        If pendingrefreshcount < 5 Then
            usedaytable = True
        End If


        Dim SQL As String

        If Not usedaytable Then

            SQL = <sql><![CDATA[
select
stockno,
sum(rc) as rc,
y,
m,
coalesce(sum(qty),0) as qty,
months,
coalesce(sum(turnover),0) as turnover,
coalesce(sum(profit),0) as profit

from
(

-- Invoice

select 
stmaster.stockno,count(*) as rc,
extract(year from INV_INVOICE.INVOICEDATE) as y,
extract(month from INV_INVOICE.INVOICEDATE) as m,
sum(cast(INV_INVOICE_DETAIL.QUANTITY as double precision)*STOCK_UNIT_PRICE.unit_quantity* iif(INV_INVOICE_DETAIL.IS_RETURN=1,-1,1)) as qty,
datediff(month,INV_INVOICE.INVOICEDATE,CURRENT_DATE ) as months,
sum(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC) as turnover,
sum(
Round(CAST(INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC AS DOUBLE PRECISION) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) * INV_INVOICE_DETAIL.QUANTITY * INV_INVOICE_DETAIL.COSTPRICE), 2)
) AS profit


from 
INV_INVOICE_DETAIL
INNER JOIN STOCK_UNIT_PRICE ON INV_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO

left join INV_INVOICE on INV_INVOICE.INVOICENO = INV_INVOICE_DETAIL.INVOICENO
inner join STMASTER ON STMASTER.stockno = inv_invoice_detail.stockno
where 
stmaster.stockno = @stockno
and
datediff(month,INV_INVOICE.INVOICEDATE,CURRENT_DATE ) between 0 and @months 
{invfilter}

group by
stmaster.stockno,
extract(year from INV_INVOICE.INVOICEDATE),
extract(month from INV_INVOICE.INVOICEDATE),
datediff(month,INV_INVOICE.INVOICEDATE,CURRENT_DATE )


UNION ALL

-- Credit Note
select 
stmaster.stockno,count(*) as rc,
extract(year from INV_CREDITNOTE.CREDITNOTEDATE) as y,
extract(month from INV_CREDITNOTE.CREDITNOTEDATE) as m,
sum(cast(INV_CREDITNOTE_DETAIL.QUANTITY as DOUBLE PRECISION)*STOCK_UNIT_PRICE.unit_quantity)*-1 as qty,
datediff(month,INV_CREDITNOTE.CREDITNOTEDATE,CURRENT_DATE ) as months,
sum(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC * -1) as turnover,
sum(
  (cast(INV_CREDITNOTE_DETAIL.LINETOTAL_EXC as DOUBLE PRECISION) * -1) - (cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as DOUBLE PRECISION) * INV_CREDITNOTE_DETAIL.QUANTITY * INV_CREDITNOTE_DETAIL.COSTPRICE * -1) 
) AS profit

from 
INV_CREDITNOTE_DETAIL
INNER JOIN STOCK_UNIT_PRICE ON INV_CREDITNOTE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
left join INV_CREDITNOTE on INV_CREDITNOTE.CREDITNOTENO = INV_CREDITNOTE_DETAIL.CREDITNOTENO
inner join STMASTER ON STMASTER.stockno = INV_CREDITNOTE_detail.stockno
where 
stmaster.stockno = @stockno
and
datediff(month,INV_CREDITNOTE.CREDITNOTEDATE ,CURRENT_DATE ) between 0 and @months 
{crnfilter}

group by
stmaster.stockno,
extract(year from INV_CREDITNOTE.CREDITNOTEDATE),
extract(month from INV_CREDITNOTE.CREDITNOTEDATE),
datediff(month,INV_CREDITNOTE.CREDITNOTEDATE,CURRENT_DATE )
)
group by
stockno,
y,
m,
months

              ]]></sql>.Value

            If warehouseno.HasValue Then
                SQL = SQL.Replace("{invfilter}", " AND coalesce(INV_INVOICE_DETAIL.SENDING_WAREHOUSENO,INV_INVOICE.SENDING_WAREHOUSENO) = @warehouseno")
                SQL = SQL.Replace("{crnfilter}", " AND coalesce(INV_CREDITNOTE_DETAIL.RECEIVING_WAREHOUSENO,INV_CREDITNOTE.RECEIVING_WAREHOUSENO) = @warehouseno")
            Else
                SQL = SQL.Replace("{invfilter}", "")
                SQL = SQL.Replace("{crnfilter}", "")
            End If

        Else

            If pendingrefreshcount > 0 Then
                Dim sm = New melredor.Invoice.InvoiceSummary(False, False)
                sm.Run(ddx)
            End If

            SQL = <sql><![CDATA[
select
stockno,
year_ as y,
month_ as m,
coalesce(sum(quantity),0) as qty,
months,
coalesce(sum(turnover),0) as turnover,
coalesce(sum(profit),0) as profit

from
(
select 
inv_summary_day.stockno,
inv_summary_day.quantity,
inv_summary_day.turnover,
inv_summary_day.profit,
inv_summary_day.year_,
inv_summary_day.month_,
datediff(month,datum,CURRENT_DATE ) as months
from
inv_summary_day
where 
stockno = @stockno
AND
datediff(month,datum,CURRENT_DATE ) between 0 and @months       
{whfilter}

{internaljobcardinclude}

)
group by
stockno,
year_,
month_,
months

              ]]></sql>.Value

            Dim jcSQL = <sql>
                                                 UNION ALL
                select
                stockno,
                coalesce(sum(quantity) * -1,0) as quantity,
                0 as turnover,   
                0 as profit,
                year_,
                month_,
                datediff(month,datum,CURRENT_DATE ) as months
                from STDETAIL_SUMMARY_DAY
                WHERE 
                STOCKNO = @stockno and MODULE = 'JOB'
                AND datum >= dateadd (month, (@months+3) * -1, CURRENT_DATE)
                {whfilter}
                group by
                stockno,datediff(month,datum,CURRENT_DATE ),year_,month_

                                                 </sql>.Value

            Dim inc = False

            If inc Then
                SQL = SQL.Replace("{internaljobcardinclude}", jcSQL)
            Else
                SQL = SQL.Replace("{internaljobcardinclude}", "")
            End If


            If warehouseno.HasValue Then
                SQL = SQL.Replace("{whfilter}", " AND WAREHOUSENO = @warehouseno")
            Else
                SQL = SQL.Replace("{whfilter}", "")
            End If

        End If


        Dim ct = ddx.SQLCommand(SQL)
        ct.Parameters.Add("stockno", stockno)
        ct.Parameters.Add("months", months + 3)
        If warehouseno.HasValue Then ct.Parameters.Add("warehouseno", warehouseno.Value)
        Dim q = ddx.getSQLvalues(ct)


        Dim q2 As New List(Of Dictionary(Of String, Object))

        If IncludePurchaseses Then

            SQL = <sql>
SELECT
  extract(year from STDETAIL.STDATE) as y,
  extract(month from STDETAIL.STDATE) as m,
  coalesce(sum(STDETAIL.QTY),0) as qty,
  coalesce(sum(STDETAIL.DEBIT),0) as debit,
  coalesce(sum(STDETAIL.CREDIT),0) as credit,
  coalesce(sum(STDETAIL.COSTPRICE),0) as costprice
FROM
  STDETAIL    
WHERE 
    STDETAIL.QTY > 0 
AND
    STDETAIL.STOCKNO = @stockno
AND
    STDETAIL.STDATE is not null
AND 
    stdate >= dateadd (month, (cast(@months as integer)+3) * -1, CURRENT_DATE)
{stfilter}

GROUP BY
  extract(year from STDETAIL.STDATE),
  extract(month from STDETAIL.STDATE)
ORDER BY
  extract(year from STDETAIL.STDATE),
  extract(month from STDETAIL.STDATE)

                  </sql>.Value

            If warehouseno.HasValue Then
                SQL = SQL.Replace("{stfilter}", " AND WAREHOUSENO = @warehouseno")
            Else
                SQL = SQL.Replace("{stfilter}", "")
            End If

            ct = ddx.SQLCommand(SQL)
            ct.Parameters.Add("stockno", stockno)
            ct.Parameters.Add("months", months)

            If warehouseno.HasValue Then ct.Parameters.Add("warehouseno", warehouseno.Value)
            q2 = ddx.getSQLvalues(ct)

        End If


        Dim SQLlookupsales = Function(yearA As Integer, monthA As Integer) As Decimal?
                                 For Each R In q
                                     If R.Item("y") = yearA And R.Item("m") = monthA Then
                                         Dim d As Decimal = CDbl(R.Item("qty"))
                                         Return System.Math.Abs(d)
                                     End If
                                 Next
                                 Return Nothing
                             End Function


        Dim SQLlooksalesall = Function(yearA As Integer, monthA As Integer) As Dictionary(Of String, Object)
                                  For Each R In q
                                      If R.Item("y") = yearA And R.Item("m") = monthA Then
                                          Return R
                                      End If
                                  Next
                                  Return Nothing
                              End Function

        Dim SQLlookuppurchases = Function(yearA As Integer, monthA As Integer) As Dictionary(Of String, Object)
                                     For Each R In q2
                                         If R.Item("y") = yearA And R.Item("m") = monthA Then
                                             Return R
                                         End If
                                     Next
                                     Return Nothing
                                 End Function


        Dim rs = New DatapointList

        Dim counter As Integer = 0

        Dim FirstPurchaseDate As Date = Date.MaxValue
        Dim FirstSaleDate As Date = Date.MaxValue

        If IncludePurchaseses Then

            If q2.Count > 0 Then FirstPurchaseDate = DateSerial(CInt(q2(0)("y")), CInt(q2(0)("m")), 1)

        Else

            Dim purchasecachekey = Utils.cachekeybuild("Forecasting.Data.Retrieve", "firstPurchase", stockno)

            If cache IsNot Nothing AndAlso cache.CacheContains(purchasecachekey) Then
                FirstPurchaseDate = CType(cache.CacheGet(purchasecachekey), Date)
            Else

                Dim datevalue = ddx.getSQLvalueDate("select min(stdate) from stdetail where stockno=@stockno and qty>0", New With {.stockno = stockno})
                If datevalue.HasValue Then FirstPurchaseDate = datevalue.Value
                If cache IsNot Nothing Then cache.CacheSet(purchasecachekey, FirstPurchaseDate)

            End If

        End If

        If q.Count > 0 Then FirstSaleDate = q.Min(Function(row) DateSerial(CType(row("y"), Int32), CType(row("m"), Int32), 1))


        Dim firstdate = Utils.DateMin(FirstSaleDate, FirstPurchaseDate)

        Dim IncurrentMonth As Integer

        If IncludeCurrentMonth Then
            IncurrentMonth = 0
        Else

            IncurrentMonth = 1


        End If


        If q.Count = 1 AndAlso (q(0).Item("y") = Date.Today.Year And q(0).Item("m") = Date.Today.Month) And FirstPurchaseDate >= Utils.DateFirstDayOfMonth(Date.Today) And FirstSaleDate >= Utils.DateFirstDayOfMonth(Date.Today) Then
            IncurrentMonth = 0
        End If



        For monthoffset As Integer = months To IncurrentMonth Step -1
            Dim targetdate = Utils.DateFirstDayOfMonth(Date.Today).AddMonths(-monthoffset)
            Dim year As Integer = targetdate.Year
            Dim month As Integer = targetdate.Month


            If targetdate >= firstdate Then

                Dim salesunits = SQLlookupsales(year, month)
                Dim pointindex = counter
                counter += 1


                Dim units As Decimal

                Dim sales As Decimal

                Dim purchases As Decimal


                Dim profit As Decimal

                If Not salesunits.HasValue Then

                    units = Decimal.Zero
                    sales = Decimal.Zero
                    purchases = Decimal.Zero
                    profit = Decimal.Zero

                Else
                    units = salesunits.Value
                    Dim a = SQLlooksalesall(year, month)
                    sales = CType(a("turnover"), Decimal)

                    profit = CType(a("profit"), Decimal)
                    purchases = salesunits.Value

                End If

                Dim point = New Datapoint(pointindex, units)
                point.X_Label = String.Format("{0}-{1}", year, month)
                point.Datum = DateSerial(year, month, 1)

                point.Sales_Value = sales
                point.Sales_Units = purchases

                point.Sales_Profit = profit

                If IncludePurchaseses Then
                    Dim purchasesdata = SQLlookuppurchases(year, month)
                    If purchasesdata IsNot Nothing Then
                        point.Purchase_Units = CType(purchasesdata("qty"), Decimal)
                        point.Purchase_Value = CType(purchasesdata("debit"), Decimal)
                    End If

                End If

                rs.Add(point)
            End If
        Next
        rs.Enhance()

        If cache IsNot Nothing Then cache.CacheSet(cachekey, rs)

        Return rs


    End Function

End Class
End Namespace
