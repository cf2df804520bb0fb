' Revalues stock priced in one currency at a new exchange rate. Run checks the currency and rate,
' queues every stmaster item in that currency and creates one shared St_Adjustment. It then runs
' the base task, during which ProcessItem updates supplier list prices and adds a new-cost line
' for each item. Afterwards the adjustment is processed and its stock detail rows are stamped with
' the currency and rate. The partial St_Adjustment class gives creation defaults, validation, line
' adding, change tracking and dictionary transport.
Imports AppCore
Imports melredor.Stock

Namespace Stock
Public Class StockRevalue_Currency
    Inherits MultiConsumerTaskWithDB(Of Integer)

    Private currencyno As Integer
    Private RoE As Decimal
    Public Property AuditNo As Integer
    Public Sub New(ByVal _currencyno As Integer, ByVal _RoE As Decimal)
        currencyno = _currencyno
        RoE = _RoE
    End Sub

    ''' <summary>
    ''' Finds how far back purchases must go to cover soh. The block walks purchases (positive
    ''' stdetail qty) from the newest auditno, summing qty times UNIT_QUANTITY, and returns the
    ''' auditno where the sum first reaches soh. For example, soh 10 with purchases of 4 (audit 50),
    ''' 5 (audit 40) and 6 (audit 30), all at unit quantity 1, gives sums 4, 9 and 15, so 30 is
    ''' returned.
    ''' </summary>
    Public Shared Function LastAuditnoOfInterest_Purchase(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal soh As Decimal) As Integer
        Dim nss = <sql><![CDATA[
execute block 
 returns ( AUDITNO Integer)
AS
declare variable qty float;
declare variable soh float;
declare variable qtyrs float;
declare variable auditno_temp integer;
begin
qtyrs = 0;
auditno_temp = 0;

soh = #soh;


    for select cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision),stdetail.auditno FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.STOCKNO = #stockno AND stdetail.QTY > 0 order by auditno desc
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
                      ]]></sql>

        Dim s = nss.Value

        ' The #stockno and #soh placeholders are filled in as text before the block runs.
        s = s.Replace("#stockno", stockno)
        s = s.Replace("#soh", soh)

        Dim res = ddx.getSQLvalues(s)

        Dim aud As Integer? = res(0)("auditno")


        ' If there are no purchases, or they never reach soh, AUDITNO stays null and 0 is
        ' returned, so the caller's auditno >= filter keeps every purchase.
        If Not aud.HasValue Then
            aud = 0
        End If
        Return aud
    End Function

    ''' <summary>
    ''' Loads purchases from the cut-off auditno onward, oldest stdate first. ProcessItem reverses
    ''' the list to start from the newest.
    ''' </summary>
    Public Shared Function PurchaseDetailsForOnHand(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal onhand As Decimal) As MelreDorBindingList(Of Stdetail)
        Dim qr = New MelreDorQuery(Of Stdetail)(ddx)
        qr.addWhere("stockno", stockno)
        qr.addWhere("qty", ">", 0)
        qr.addWhere("auditno", ">=", LastAuditnoOfInterest_Purchase(ddx, stockno, onhand))
        qr.addOrderBy("stdate asc,auditno asc")
        qr.Run()
        Return qr.List
    End Function

    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        If currencyno = 0 Then
            Throw New InvalidBizException("Currency required")
        End If

        If RoE = 0 Then
            Throw New InvalidBizException("Exchange rate required")
        End If

        Dim newCurrency = ddx.Load(Of melredor.Common.C_Currency)(currencyno)


        Dim stocknos = ddx.getSQLScalarValuesInteger("select stockno from stmaster where currencyno = @currencyno", New With {.currencyno = currencyno})

        AddRange(stocknos, True)

        'For each item that uses the currency...
        'Where it's tracking purchases as quantities (which in traditional setup will be for quantity=1 and all purchases then). 
        'Set the QTY (and QTY left?) Cost price according to the exchange rate. For FIFO items then essentially reprice those 
        'items in stock. Do this for all purchases backwards until the amount of qty=SOH and no more


        sadj = New St_Adjustment
        ' sadj must exist before MyBase.Run, because ProcessItem adds lines to it without
        ' checking.
        sadj.Init(ddx)
        sadj.description = "Stock currency revaluation"

        MyBase.Run(ddx)

        ' Lines with no cost change were removed in ProcessItem, so an empty adjustment means
        ' nothing needs processing.
        If sadj.Details.Count > 0 Then
            ReportProgress(99, "Processing Adjustment")

            sadj.Process(ddx)

            Dim desc = String.Format("Currency Revaluation {0} @ {1:n2}", newCurrency.iso_currency_code, RoE)
            ' Stamps the stock detail rows written under the adjustment's auditno with this
            ' currency, the rate, and a text such as "Currency Revaluation" plus the ISO code and
            ' rate to two decimals.
            ddx.runSQL("UPDATE stdetail SET currencyno = @currencyno,valuation_currency_roe = @valuation_currency_roe,description = @description WHERE auditno = @auditno", New With {.currencyno = currencyno, .valuation_currency_roe = RoE, .auditno = sadj.auditno, .description = desc})

            ' AuditNo stays unset when no adjustment was needed.
            AuditNo = sadj.auditno

        End If

    End Sub

    ''' <summary>
    ''' Sets supplier list prices quoted in this currency to list_price_currency times the new rate,
    ''' rounded to 2 places. For example, 15.00 at 12.50 gives 187.50, and a null
    ''' list_price_currency gives 0.
    ''' </summary>
    Private Sub UpdateListPrice(ByVal ddx As MelreDorContext, ByVal stockno As Integer)
        Dim sqlListPrice = "UPDATE Stock_Supplier set LIST_PRICE = round( (coalesce(list_price_currency,0) * cast(@newRoE as decimal(18,2) ) ) ,2) WHERE list_currencyno = @list_currencyno AND stockno = @stockno"
        ddx.runSQL(sqlListPrice, New With {.stockno = stockno, .list_currencyno = currencyno, .newRoE = RoE})
        Stock_Supplier.UpdateStMaster(ddx, stockno)
    End Sub

    Dim sadj As St_Adjustment = Nothing
    ''' <summary>
    ''' Guards the shared sadj, since ProcessItem can run for several items at once.
    ''' </summary>
    Dim _lock As New Object


    ''' <summary>
    ''' Values the on-hand quantity from the newest purchase back. Each purchase covers at most what
    ''' is still unaccounted for, and purchases in this currency are rescaled from their own rate to
    ''' the new one. The new cost is the total value divided by the quantity on hand.
    ''' </summary>
    Public Overrides Sub ProcessItem(ByVal ddx As MelreDorContext, ByVal stockno As Integer)
        'Get all purchases for stock with 

        Dim stmaster = ddx.Load(Of Stmaster)(stockno)

        Dim newCost As Decimal
        Dim originalQtyOnHand = stmaster.instock

        ' List prices are updated even for items with nothing on hand, which stop right after
        ' this.
        UpdateListPrice(ddx, stockno)

        'Not on hand of this item... no valuation
        If originalQtyOnHand <= 0 Then
            Exit Sub
        End If

        Console.WriteLine("value before: {0}", stmaster.instock * stmaster.avecopr)

        Dim purchases = PurchaseDetailsForOnHand(ddx, stockno, originalQtyOnHand)

        Dim runSoFar = originalQtyOnHand

        Dim value_after_rev_total As Decimal = 0

        For Each purchase In purchases.Reverse
            ' With 10 on hand and newest purchases of 4, 5 and 6, the lines take 4, 5 and 1, while
            ' runSoFar goes 10, 6, 1, -5.
            Dim quantityPerCost = Math.Min(runSoFar, purchase.qty)
            Dim valueadjperline As Decimal
            Dim value_before_rev As Decimal

            Console.WriteLine("{0} : {1} : {2}", runSoFar, purchase.qty, quantityPerCost)

            Console.WriteLine("costprice:{0:n2}", purchase.costprice)

            valueadjperline = quantityPerCost * purchase.costprice
            value_before_rev = valueadjperline

            If purchase.currencyno = currencyno Then
                If purchase.valuation_currency_roe <> 0 Then
                    ' For example, 4 units at cost 20 bought at rate 10 become 80 / 10 * 12 = 96
                    ' at a new rate of 12. A purchase with rate 0, or in another currency, keeps
                    ' its value of 80.
                    valueadjperline = (quantityPerCost * purchase.costprice) / purchase.valuation_currency_roe * RoE
                End If
            End If


            Console.WriteLine("rowvalue: {0} was {1}", valueadjperline, value_before_rev)

            value_after_rev_total += valueadjperline

            runSoFar = runSoFar - purchase.qty
        Next

        ' For example, a revalued total of 196 over 10 units gives 19.60.
        newCost = AppCore.Utils.SmartRound(value_after_rev_total / (originalQtyOnHand), 2)

        Console.WriteLine("totalValue: {0}", value_after_rev_total)
        Console.WriteLine("NewCost: {0}", newCost)

        SyncLock _lock
            Dim line As St_Adjustment_Detail

            ' With no unit given, addLine uses the item's main unit. It throws for non-stock,
            ' service or discount items, and that exception ends this item's processing.
            line = sadj.addLine(stockno, Nothing)
            line.costprice = newCost

            ' Drops lines whose new cost brings no cost change, so the adjustment holds only real
            ' revaluations.
            If line.AdjustmentCostCostPriceChange = 0 Then
                sadj.Details.DeleteItem(ddx, line)
            End If

        End SyncLock
    End Sub
End Class

Partial Public Class St_Adjustment
    Inherits DD.Stock.St_Adjustment
    Implements IStockRelatedMain(Of St_Adjustment_Detail), ITransportable, ITransportableDictionary

    ''' <summary>
    ''' Lines are tied to this adjustment through stadjno, and their list changes feed
    ''' Details_ListChanged.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of St_Adjustment, St_Adjustment_Detail)("stadjno", Me, Nothing)

    Public Delegate Sub ProcessProgressEventHandler(ByVal msg As String)

    Public Event ProcessProgress As ProcessProgressEventHandler

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills creation defaults from the context: current time, a dated description, default
    ''' warehouse and branch, and the active user as editor and employee. It keeps ddx in _ddx for
    ''' the one-context addLine.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        datum = DateTime.Now
        description = "SADJ " & AppCore.Utils.date2string(DateTime.Today)
        Details.NewMaster()
        warehouseno = ddx.DefaultWarehouseno
        setBranch(ddx.DefaultBranch)
        edit_userno = ddx.ActiveUserNo
        empno = ddx.ActiveUserNo
    End Sub

    Public Sub Changed()
        PropertyHasChanged("NotSet")
    End Sub

    ''' <summary>
    ''' Checks the description, the posting GL account, the warehouse and then each line, in that
    ''' order. It stops at the first failure and leaves the message in _error or as a column error
    ''' on accountno.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()

        If String.IsNullOrWhiteSpace(Me.description) Then
            _error = "Description is empty"
            Return False
        End If

        If Me.accountno.HasValue Then
            Me.loadAccount()
            If Me.Account.allowpost = False Then
                SetColumnError("accountno", "GL Account Not Allow Post")
                Return False
            End If
        End If

        If Not Me.warehouseno.HasValue Then
            _error = "Warehouse Required"
            Return False
        End If

        For Each line In Me.Details
            If line.isValid = False Then
                _error = line.Error
                Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' recalculate total by analysing line items
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Calc()
        '[Current details:
        'Qty difference:displayed on screen and used to do the adjustment in stock
        'Total cost diff: displayed on screen and details xxx 
        'Adjustmentcost: total cost diff should equal total cost diff
        '     Adjustment cost = cost price change (only) * QtyDiff 
        ' Only the QtyDiff is entered by the user, and this is used directly to audit the stock on hand.
        'Cost price Diff = what is entered by the user for the cost price. The actual Cost price used will depend 
        ' on the specific costing class of the item (FIFO/Average).
        ' So - the totalcostdiff and the costpricediff should not necessarily be the same. However, totalcostdiff
        ' will be updated maintained in the FK pair consistency (eventually).

        Dim tot As Decimal = 0
        For Each line In Details
            tot += line.adjustmentcost
        Next
        total = tot
    End Sub

    Public Function addLine(ByVal stockno As Integer, ByVal unitno As Integer?) As St_Adjustment_Detail
        Return addLine(_ddx, stockno, unitno)
    End Function
    ''' <summary>
    ''' Rejects the item if isValidItem fails or the item is non-stock, service or discount. A
    ''' missing unitno falls back to the main unit, and Reset runs only once the item and unit are
    ''' set.
    ''' </summary>
    Public Function addLine(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal unitno As Integer?) As St_Adjustment_Detail Implements IStockRelatedMain(Of St_Adjustment_Detail).addLine
        Dim val = Stmaster.isValidItem(_ddx, stockno)
        If val.valid = False Then
            Throw New InvalidBizException(val.reason)
        End If

        Dim it = ddx.Load(Of Stmaster)(stockno)
        If it.nsiitem Then
            Throw New InvalidBizException("Can't adjust a Non Stock item")
        End If
        If it.serviceitem Then
            Throw New InvalidBizException("Can't adjust a Service item")
        End If
        If it.is_discount Then
            Throw New InvalidBizException("Can't adjust a discount item")
        End If

        If unitno Is Nothing Then
            unitno = it.main_unitno
        End If

        Dim det As New St_Adjustment_Detail
        det.Init(ddx)

        det.setStadj(Me)
        det.setStock(it)
        det.description = det.Stock.description1
        det.unitno = unitno
        det.stcode = det.Stock.stcode


        det.Reset()

        Details.Add(det)


        Return det
    End Function

    ''' <summary>
    ''' Reports any added, deleted or edited line as a change to "details" on the header.
    ''' </summary>
    Private Sub Details_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged Then
            PropertyHasChanged("details")
        End If
    End Sub

    ''' <summary>
    ''' A processed adjustment, one with an auditno, leaves its lines alone. Otherwise a new
    ''' warehouseno Resets every line, just as addLine does.
    ''' </summary>
    Private Sub St_Adjustment_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If Me.auditno IsNot Nothing Then
            Exit Sub
        End If

        If e.PropertyName = "warehouseno" Then
            'Reset all details
            For Each det In Details
                det.Reset()
            Next
        End If
    End Sub

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.stadjno
    End Function

    ''' <summary>
    ''' Returns Nothing for any id.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, ByVal id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds "[stockadjustment.id]" (the stadjno) and "[lines]", one dictionary per line, to the
    ''' header fields. Details is loaded first so stored lines are included.
    ''' </summary>
    Public Function GetTransportableDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim res = DDbase.TransportDictionary(Me)

        res("[stockadjustment.id]") = Me.TransportID

        Dim detailList As New List(Of Dictionary(Of String, Object))
        Details.Load()
        For Each d In Details
            detailList.Add(d.GetTransportableDictionary)
        Next

        res("[lines]") = detailList

        Return res
    End Function

    Public Sub LoadFromTransportableDictionary(ByVal d As System.Collections.Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        Me.SuspendPropertyChangeEvent()
        ' Init's defaults come first and are then overwritten by the dictionary values, with
        ' property change events suspended around the whole load.
        Me.Init(_ddx)
        DDbase.BaseLoadFromTransportableDictionary(Me, d)


        For Each lineDict As Dictionary(Of String, Object) In CType(d("[lines]"), System.Collections.IEnumerable)
            Dim det = New St_Adjustment_Detail
            det.Init(_ddx)
            det.LoadFromTransportableDictionary(lineDict)
            ' Each line is linked to this adjustment only after its own fields are loaded.
            det.setStadj(Me)
            Details.Add(det)
        Next

        Me.ResumePropertyChangeEvent()
    End Sub

End Class
End Namespace
