' Defines codes for stock cost valuation methods and calculates a weighted average cost price for
' a stock item as of a date. Stock_Valuation_Methods holds the code constants and builds a
' bindable list of code and description pairs for selection. StockLevelCalc works on stock detail
' movements: QVbefore finds how far back the newest movements cover the current stock on hand and
' totals quantity and value in that window, QVat totals one movement, and
' Calculate_AverageCostPrice3B adds both for the last incoming movement up to the date and divides
' value by quantity.
Imports melredor.Misc

Namespace Stock

    Public NotInheritable Class Stock_Valuation_Methods
        Inherits GenericValueDescriptionClass

        Public Const AveragePurchasePrice As String = "AVG "
        Public Const FirstInFirstOut As String = "FIFO"
        Public Const LastInFirstOut As String = "LIFO"
        Public Const SupplierListIfNoAvgCost As String = "SLNAVG"
        Public Const SupplierList As String = "SL"
        Public Const SupplierListIfNoStockElseAvg As String = "SLNS"
        Public Const LastPurchase As String = "LPUR"

        ''' <summary>
        ''' Builds a new list on each call holding five of the codes above, in display order.
        ''' </summary>
        Public Shared Function All() As ComponentModel.BindingList(Of Stock_Pricing_Method)
            Dim result As New ComponentModel.BindingList(Of Stock_Pricing_Method)
            Dim m As Stock_Pricing_Method

            m = New Stock_Pricing_Method(AveragePurchasePrice, "Average Purchase Cost")
            result.Add(m)
            m = New Stock_Pricing_Method(SupplierListIfNoAvgCost, "Supplier list if no avg purchase cost")
            result.Add(m)
            m = New Stock_Pricing_Method(SupplierList, "Supplier list")
            result.Add(m)
            m = New Stock_Pricing_Method(SupplierListIfNoStockElseAvg, "if SOH=0 use supplier list price else avg")
            result.Add(m)
            m = New Stock_Pricing_Method(LastPurchase, "Last Purchase Cost")
            result.Add(m)

            Return result
        End Function

        Public Sub New(ByVal valu As String, ByVal descr As String)
            Value = valu
            Description = descr
        End Sub

    End Class


    Public Class StockLevelCalc

        ''' <summary>
        ''' Quantity and value pair: Q in base units, V as cost price times quantity.
        ''' </summary>
        Public Class QV
            Public Q As Decimal
            Public V As Decimal
        End Class

        Public Shared Function QVat(ddx As MelreDorContext, stockno As Integer, detailno As Integer) As QV
            Dim res As Dictionary(Of String, Object)
            Dim resc As List(Of Dictionary(Of String, Object))
            ' Both sums cover the single given movement; an aggregate always returns one row, so
            ' resc(0) exists even with no match, coalesce turns empty sums into zero and maxvalue
            ' keeps the value from going below zero.
            Dim sql As String = <sql><![CDATA[
select 
maxvalue(0, coalesce( (sum(cast(stdetail2.COSTPRICE as double precision)*stdetail2.QTY)), 0) ) as v,
coalesce( sum(stdetail2.qty*STOCK_UNIT_PRICE2.UNIT_QUANTITY), 0) as q
from STDETAIL as stdetail2 
inner join STOCK_UNIT_PRICE as STOCK_UNIT_PRICE2 on STDETAIL2.UNITNO = stock_unit_price2.priceno 
where stdetail2.stockno=@stockno and stdetail2.detailno=@detailno                          
                      ]]></sql>.Value
            resc = ddx.GetSQLvalues(sql, New With {.stockno = stockno, .detailno = detailno})
            res = resc(0)
            Dim result As New QV
            result.Q = CDec(res("q"))
            result.V = CDec(res("v"))
            Return result
        End Function

        Public Shared Function QVbefore(ddx As MelreDorContext, stockno As Integer, detailno As Integer) As QV
            Dim res As Dictionary(Of String, Object)
            Dim resc As List(Of Dictionary(Of String, Object))
            'query for V,Q until detailno

            Dim sql3 As String = <sql><![CDATA[
execute block 
 returns ( AUDITNO Integer,soh float)
AS
declare variable qty float;
declare variable qtyrs float;
declare variable auditno_temp integer;
begin
qtyrs = 0;
auditno_temp = 0;

SELECT coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.STOCKNO = 126 
into soh;

 for select cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision),stdetail.auditno FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.STOCKNO = 126 order by auditno desc
into:           qty, auditno_temp
   do begin
      qtyrs = qtyrs + qty;   
                    If (qtyrs >= soh) Then
                        begin
         AUDITNO = auditno_temp;
         break;         
                        End
                        End

   suspend;  
                        End
                      ]]></sql>.Value

            ' The block totals stock on hand in base units, then walks movements from the newest
            ' audit number down, adding quantities until the running total reaches that stock on
            ' hand, and returns the audit number where it stopped. Example: on hand 10, newest
            ' movements 4, 3, 5 at audits 50, 40, 30 give running totals 4, 7, 12, so audit 30 is
            ' returned. Every 126 in the text is replaced by the stock number before it runs.
            sql3 = sql3.Replace("126", CStr(stockno))
            resc = ddx.GetSQLvalues(sql3, Nothing)
            Dim last_auditno_of_interest As Integer? = resc(0)("auditno")
            ' If the running total never reaches stock on hand the audit number stays empty, and 0
            ' then lets every movement count.
            If last_auditno_of_interest Is Nothing Then last_auditno_of_interest = 0

            Dim sql As String = <sql><![CDATA[
select 
maxvalue(0, coalesce( (sum(cast(stdetail2.COSTPRICE as double precision)*stdetail2.QTY)), 0) ) as v,
coalesce( sum(stdetail2.qty*STOCK_UNIT_PRICE2.UNIT_QUANTITY), 0) as q
from STDETAIL as stdetail2 
inner join STOCK_UNIT_PRICE as STOCK_UNIT_PRICE2 on STDETAIL2.UNITNO = stock_unit_price2.priceno 
where stdetail2.stockno=@stockno and stdetail2.detailno<@detailno and stdetail2.auditno >= @last_auditno_of_interest                          
                      ]]></sql>.Value
            ' Only movements before the given detail that fall inside the audit window found above
            ' are totalled.
            resc = ddx.GetSQLvalues(sql, New With {.stockno = stockno, .detailno = detailno, .last_auditno_of_interest = last_auditno_of_interest})
            res = resc(0)
            Dim result As New QV
            result.Q = CDec(res("q"))
            result.V = CDec(res("v"))
            Return result
        End Function

        Public Function Calculate_AverageCostPrice3B(ddx As MelreDorContext, stockno As Integer, asof As Date) As Decimal
            'get stdetailno of last purchase
            Dim detailno As Integer? = ddx.getSQLvalueInt("select max(detailno) from STDETAIL where stdetail.stockno=@stockno and stdetail.stdate<=@datum and qty>0", New With {.stockno = stockno, .datum = asof})
            ' detailno is the latest incoming movement, with positive quantity, dated on or before
            ' asof.
            Dim qvBeforeResult As QV = QVbefore(ddx, stockno, detailno)
            Dim qvAtResult As QV = QVat(ddx, stockno, detailno)
            ' Window totals plus the purchase itself, e.g. V 80 + 40 and Q 6 + 4 give 120 / 10 =
            ' 12; a zero quantity gives 0.
            Dim v As Decimal = qvBeforeResult.V + qvAtResult.V
            Dim q As Decimal = qvBeforeResult.Q + qvAtResult.Q
            Dim avp As Decimal
            If q = 0 Then
                avp = 0
            Else
                avp = v / q
            End If
            avp = AppCore.Utils.SmartRound(avp, 4) 'round unit price to 4 digits
            'watch out, the q can get negative, when losing stock
            If avp < 0 Then avp = 0
            Return avp
        End Function


    End Class

End Namespace
