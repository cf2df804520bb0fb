' Gathers stock figures for a dashboard and offers routines that report on or post stock
' corrections. Init runs first: it records the as-of date from the shared dashboard data, counts
' physical items with negative stock, sums invoice quantity sold below average cost in that date's
' month, and reads the GL and average-cost stock values whose gap the difference properties
' expose. StockValue_Difference_Fix posts a journal for that gap between the configured stock and
' cost-of-sales accounts. StockValue_Master_Detail_Difference_Fix posts stock rows and GL lines
' per item under one audit number. SoldBelowCostDetail walks each stock number with movements in a
' range through SoldBelowCostDetailForItem.
Namespace Dashboard

Public Class StockDashboard
    Implements IDashboardElement
    Dim _cache As New OneCache

    Public Property ItemsSoldBelowCostThisMonth As Integer

    ''' <summary>
    ''' As-of date copied from the shared dashboard data in Init; Calc_ItemsSoldBelowCostThisMonth
    ''' derives its month from it, so Init must set it before that call is made.
    ''' </summary>
    Dim ASOF As Date
    Public Property StockValue_GL As Decimal
    Public Property StockValue_AvgCostInStock As Decimal

    ''' <summary>
    ''' Average-cost value minus GL value, passed through SmartRound with 2 as its second argument;
    ''' a positive result means the average-cost figure is higher, e.g. 1050 against 1000 gives 50.
    ''' </summary>
    Public ReadOnly Property StockValue_Difference As Decimal
        Get
            Return AppCore.Utils.SmartRound(StockValue_AvgCostInStock - StockValue_GL, 2)
        End Get
    End Property

    ''' <summary>
    ''' Difference as a percentage of the GL value, e.g. 50 over 1000 gives 5; a zero GL value
    ''' returns 0 instead of dividing by zero.
    ''' </summary>
    Public ReadOnly Property StockValue_DifferencePerc As Decimal
        Get
            If StockValue_GL = 0 Then Return 0
            Return StockValue_Difference / StockValue_GL * 100
        End Get
    End Property


    Public Sub Init(ddx As MelreDorContext, dshared As DashboardShared) Implements IDashboardElement.Init
        Me.ASOF = dshared.datum

        ' Counts only items with both SERVICEITEM and NSIITEM at 0 and a negative instock figure.
        Me.NegativeStockCount = ddx.getSQLvalueInt("select count(*) from STMASTER where SERVICEITEM=0 and NSIITEM=0 and instock < 0")

        ItemsSoldBelowCostThisMonth = Calc_ItemsSoldBelowCostThisMonth(ddx)
        ' The GL value is taken at today's date, while the as-of date drives only the below-cost
        ' month.
        StockValue_GL = Stock.StockValuator.StockValue_GL(ddx, Date.Today)
        StockValue_AvgCostInStock = Stock.StockValuator.StockValue_AvgCostInstockNow(ddx)


    End Sub
    Public Property NegativeStockCount As Integer = 0

    Public ReadOnly Property Name As String Implements IDashboardElement.Name
        Get
            Return "Stock"
        End Get
    End Property

    ''' <summary>
    ''' Sums quantities, not line counts, of invoice lines dated within the ASOF month whose
    ''' exclusive unit price is positive but under the item's AVECOPR, with positive quantity and
    ''' NSIITEM 0; coalesce makes a month with no such lines return 0.
    ''' </summary>
    Public Function Calc_ItemsSoldBelowCostThisMonth(ddx As MelreDorContext) As Integer

        Dim sql = <sql><![CDATA[
                          select coalesce(sum(INV_INVOICE_DETAIL.QUANTITY),0) from INV_INVOICE_DETAIL
inner join inv_invoice ON (INV_INVOICE_DETAIL.INVOICENO = inv_invoice.INVOICENO)
inner join STMASTER on (INV_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO)
WHERE inv_invoice.INVOICEDATE between @from AND @to
AND INV_INVOICE_DETAIL.UNITPRICE_EXC<STMASTER.AVECOPR AND INV_INVOICE_DETAIL.QUANTITY>0
 AND INV_INVOICE_DETAIL.UNITPRICE_EXC > 0 AND STMASTER.NSIITEM = 0
                      ]]></sql>.Value

        ' The range runs from the first to the last day of the ASOF month, so ASOF must already be
        ' set.
        Dim param = New With {.[from] = AppCore.Utils.DateFirstDayOfMonth(ASOF), .[to] = AppCore.Utils.DateLastDayOfMonth(ASOF)}
        Return ddx.getSQLvalueInt(sql, param)

    End Function

    ''' <summary>
    ''' Use the stock cals to give STock Value
    ''' This is used to check agains the GL value if
    ''' desired
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Calc_StockValue_ValuationMethod(ddx As MelreDorContext, datum As Date) As Decimal
        ' Each row from the stock-value query computes its value at datum and the values are
        ' summed; an empty query returns 0.
        Dim qry As New melredor.Queries.StockValueAtDate_qry(ddx)
        qry.Run()
        Dim count As Integer = 0
        Dim sum As Decimal = 0

        For Each stv As melredor.Queries.StockValueAtDate In qry.List
            stv.CalculateValueOnly(ddx, datum)
            count += 1
            sum = sum + stv.stockvalue
        Next

        Return sum

    End Function

    ''' <summary>
    ''' Posts a two-line adjustment journal moving diff between the configured stock and
    ''' cost-of-sales accounts and returns the new journal number. A positive diff debits stock and
    ''' credits cost of sales; e.g. diff -30 credits stock 30 and debits cost of sales 30. A zero
    ''' diff takes the credit branch on stock and the debit branch on cost of sales, both with 0.
    ''' </summary>
    Public Shared Function StockValue_Difference_Fix(ddx As MelreDorContext, diff As Decimal) As Integer
        Dim ajx As New GL.Gl_Adjustmentjournal
        ajx.Init(ddx)
        ajx.description = "Stock Equilisation " + Date.Now.ToString("dd/MM/yyyy HH:mm")
        Dim ajd As GL.Gl_Adjustmentjournal_Detail

        ajd = New GL.Gl_Adjustmentjournal_Detail
        ajd.Init(ddx)
        ajd.glaccno = ddx.Config.getConfigInt("gl.acc.stock")
        If diff > 0 Then
            ajd.debit = Math.Abs(diff)
        Else
            ajd.credit = Math.Abs(diff)
        End If
        ajd.description = "Stock Equilisation"
        ajd.vattypeno = melredor.Common.C_Vattable.VATnotapplicable(ddx).vatno
        ajd.seq = 1
        ajx.Detail.Add(ajd)


        ajd = New GL.Gl_Adjustmentjournal_Detail
        ajd.Init(ddx)
        ajd.glaccno = ddx.Config.getConfigInt("gl.acc.cos")
        If diff > 0 Then
            ajd.credit = Math.Abs(diff)
        Else
            ajd.debit = Math.Abs(diff)
        End If
        ajd.description = "Stock Equilisation"
        ajd.vattypeno = melredor.Common.C_Vattable.VATnotapplicable(ddx).vatno
        ajd.seq = 1
        ajx.Detail.Add(ajd)

        ' The journal header is saved before its detail lines, both inside one save session.
        ddx.BeginSave()
        ddx.Save(ajx)
        ajx.Detail.Save(ddx)
        ddx.EndSave()
        Return ajx.ajno

    End Function

    ''' <summary>
    ''' Correct the difference in STMASTER and STMASTERDETAIL
    ''' by manual adjustment in STMASTER directly.
    ''' Add an stmasterdetail
    ''' Create the GL journal with stock vs cos
    ''' Create an stdetail for the equlisation
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <returns></returns>
    Public Shared Function StockValue_Master_Detail_Difference_Fix(ddx As MelreDorContext) As Integer

        Dim audit As Integer
        ' Rows come from the master-versus-detail value check query; every correction made in this
        ' call shares the single audit number taken after BeginSave.
        Dim qry As New melredor.Queries.health_st_master_detail_value_check_qry(ddx)
        qry.Run()

        ddx.BeginSave()

        audit = ddx.getAuditNo()

        For Each hv As melredor.Queries.health_st_master_detail_value_check In qry.List

            ' Items with negative stock are left untouched, as are rows whose difference is under
            ' 1 in either direction, e.g. a diff of -0.4 is skipped.
            If hv.instock < 0 Then
                ' do nothing
                Continue For
            End If
            If Math.Abs(hv.diff) < 1 Then
                ' do nothing
                Continue For
            End If


            ' Negative difference: the first stock row carries the detail value, the second
            ' carries the master value as a debit, then a pair of GL lines moves the recalculated
            ' diff between stock and cost of sales.
            If hv.diff < 0 Then '' stock value < cdetail_val
                ''Create an adjustment item into STlocation

                '' recalculate the difference
                hv.diff = hv.stmaster_value - hv.stdetail_value


                ' diff has just been recomputed as master value minus detail value, so the GL
                ' lines below use that figure rather than the one the query returned.
                Dim stockGlEntry As GL.Gldetail   'stock
                Dim cosGlEntry As GL.Gldetail   'cos

                Dim sti As New Stock.Stdetail
                sti.Init(ddx)
                sti.module_ = "FIX"
                sti.description = "Stock Equilisation A1"
                sti.stdate = Date.Today
                sti.auditno = audit
                sti.branchno = ddx.DefaultBranchNo
                sti.warehouseno = ddx.DefaultWarehouseno
                sti.stockno = hv.stockno
                sti.loadStock()
                sti.unitno = sti.Stock.main_unitno

                ' With no stock on hand one unit is used and the cost price is the absolute detail
                ' value plus the average cost; otherwise the detail value is spread over the
                ' stock, e.g. detail value 200 over 4 units gives cost price 50 and quantity -4.
                If hv.instock = 0 Then
                    sti.costprice = Math.Abs(hv.stdetail_value) + hv.avecopr
                    sti.qty = -1
                Else
                    sti.costprice = Math.Abs(hv.stdetail_value) / hv.instock
                    sti.qty = hv.instock * -1
                End If

                ' A positive detail value is credited; a zero or negative one is debited and the
                ' quantity sign flips to positive.
                If hv.stdetail_value > 0 Then
                    sti.credit = Math.Abs(hv.stdetail_value)
                Else
                    sti.debit = Math.Abs(hv.stdetail_value)
                    sti.qty = -sti.qty
                End If
                ddx.Save(sti)


                sti = New Stock.Stdetail
                sti.Init(ddx)
                sti.module_ = "FIX"
                sti.description = "Stock Equilisation A2"
                sti.stdate = Date.Today
                sti.auditno = audit
                sti.branchno = ddx.DefaultBranch.branchno
                sti.warehouseno = ddx.DefaultWarehouseno
                sti.stockno = hv.stockno
                sti.loadStock()
                sti.unitno = sti.Stock.main_unitno
                ' The second row values the stock at the average cost with quantity equal to
                ' instock, or 1 when none; both sign branches debit the master value, and a
                ' non-positive detail value makes the quantity negative.
                sti.costprice = hv.avecopr

                If hv.instock = 0 Then
                    sti.qty = 1
                Else
                    sti.qty = hv.instock
                End If

                If hv.stdetail_value > 0 Then
                    sti.debit = hv.stmaster_value
                Else
                    sti.debit = hv.stmaster_value
                    sti.qty = -sti.qty
                End If
                '' There is something funny here. 

                ddx.Save(sti)


                stockGlEntry = New GL.Gldetail
                stockGlEntry._ddx = ddx
                stockGlEntry.auditno = audit
                stockGlEntry.gldate = Date.Today
                stockGlEntry.accountno = ddx.Config.getConfigInt("gl.acc.stock")
                ' A diff below 0 credits stock by its size, otherwise stock is debited; e.g.
                ' master 150 and detail 200 give diff -50, crediting stock 50.
                If hv.diff < 0 Then
                    stockGlEntry.credit = Math.Abs(hv.diff)
                Else
                    stockGlEntry.debit = Math.Abs(hv.diff)
                End If

                stockGlEntry.description = sti.description
                stockGlEntry.branchno = ddx.DefaultBranch.branchno
                ddx.Save(stockGlEntry)

                cosGlEntry = New GL.Gldetail
                cosGlEntry._ddx = ddx
                cosGlEntry.auditno = audit
                cosGlEntry.gldate = Date.Today
                cosGlEntry.accountno = ddx.Config.getConfigInt("gl.acc.cos")
                ' The cost-of-sales line swaps the stock line's sides, so each pair balances.
                cosGlEntry.debit = stockGlEntry.credit
                cosGlEntry.credit = stockGlEntry.debit
                cosGlEntry.description = sti.description
                cosGlEntry.branchno = ddx.DefaultBranch.branchno

                ddx.Save(cosGlEntry)

            Else
                '' skip it if the diff is 0
                If hv.diff = 0 Then Continue For


                    ''Create an adjustment item into STlocation

                    '' recalculate the difference
                    hv.diff = hv.stmaster_value - hv.stdetail_value


                    Dim stockGlEntry As GL.Gldetail   'stock
                    Dim cosGlEntry As GL.Gldetail   'cos

                    Dim sti As New Stock.Stdetail
                    sti.Init(ddx)
                    sti.module_ = "FIX"
                    sti.description = "Stock Equilisation B1"
                    sti.stdate = Date.Today
                    sti.auditno = audit
                    sti.branchno = ddx.DefaultBranch.branchno
                    sti.warehouseno = ddx.DefaultWarehouseno
                    sti.stockno = hv.stockno
                    sti.loadStock()
                    sti.unitno = sti.Stock.main_unitno

                    If hv.instock = 0 Then
                        sti.costprice = Math.Abs(hv.stdetail_value) + hv.avecopr
                        sti.qty = -1
                    Else
                        sti.costprice = Math.Abs(hv.stdetail_value) / hv.instock
                        sti.qty = hv.instock * -1
                    End If


                    ' Unlike the negative branch, the first B row always credits the absolute
                    ' detail value whatever its sign.
                    sti.credit = Math.Abs(hv.stdetail_value)
                ddx.Save(sti)


                sti = New Stock.Stdetail
                sti.Init(ddx)
                sti.module_ = "FIX"
                sti.description = "Stock Equilisation B2"
                sti.stdate = Date.Today
                sti.auditno = audit
                sti.branchno = ddx.DefaultBranch.branchno
                sti.warehouseno = ddx.DefaultWarehouseno
                sti.stockno = hv.stockno
                sti.loadStock()
                sti.unitno = sti.Stock.main_unitno
                sti.costprice = hv.avecopr

                If hv.instock = 0 Then
                    sti.qty = 1
                Else
                    sti.qty = hv.instock
                End If


                ' The second B row debits the master value with a positive quantity.
                sti.debit = hv.stmaster_value
                ddx.Save(sti)


                stockGlEntry = New GL.Gldetail
                stockGlEntry._ddx = ddx
                    stockGlEntry.auditno = audit
                    stockGlEntry.gldate = Date.Today
                stockGlEntry.accountno = ddx.Config.getConfigInt("gl.acc.stock")
                    ' Stock is always debited here by the size of the recalculated diff, and the
                    ' cost-of-sales line below is credited the same amount.
                    stockGlEntry.debit = Math.Abs(hv.diff)

                    stockGlEntry.description = sti.description
                stockGlEntry.branchno = ddx.DefaultBranch.branchno
                ddx.Save(stockGlEntry)

                cosGlEntry = New GL.Gldetail
                cosGlEntry._ddx = ddx
                    cosGlEntry.auditno = audit
                    cosGlEntry.gldate = Date.Today
                cosGlEntry.accountno = ddx.Config.getConfigInt("gl.acc.cos")
                    cosGlEntry.credit = stockGlEntry.debit

                    cosGlEntry.description = sti.description
                cosGlEntry.branchno = ddx.DefaultBranch.branchno

                ddx.Save(cosGlEntry)
                End If
                ' Runs the audit check once per processed item, still inside the save session
                ' opened before the loop.
                BValidation.AssertCheckAudit(ddx, audit)
        Next

        ddx.EndSave()


        ' Returns the shared audit number, also when no row needed a correction.
        Return audit
    End Function

    ''' <summary>
    ''' Return a rowset for each stock which was sold BELOW COST
    '''- where STDETAIL.QTY<0 
    ''' - AND STDETAIL.AMOUNTEXCL<0 
    ''' - AND STDETAIL.MODULE='INV'
    ''' - AND STMASTER.SERVICEITEM = false
    ''' - AND STMASTER.NSIITEM=false
    ''' SO THIS BEING A CALCULATIO BASED ONT HE AVERAGE COST - AND AL THE OTHER STOCK VALUATION RULES 
    ''' FOR SERIALISED AND OTHER NON AVERAGE COST BASED VALUATION...
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="stockno"></param>
    ''' <returns></returns>
    Public Function SoldBelowCostDetailForItem(ddx As MelreDorContext, stockno As Integer, date_from As Date, date_to As Date) As List(Of Stock.Stdetail)
        Dim stlist As New List(Of Stock.Stdetail)

        Dim sti As Stock.Stmaster = ddx.Load(Of Stock.Stmaster)(stockno)
        ' Items that are not physical stock get an empty list.
        If Not sti.IsStockPhysical Then
            Return stlist
        End If

        ' Movements for the item within the range, in date order and by audit number within a
        ' date, so the running on-hand figure follows posting order.
        Dim qrystd As New MelreDorQuery(Of Stock.Stdetail)(ddx)
        qrystd.AddWhere("stockno", stockno)
        qrystd.AddWhereBetweenDates("stdate", date_from, date_to)
        qrystd.AddOrderBy("stdate asc") ' how it should process
        qrystd.AddOrderBy("auditno asc") ' where same date
        qrystd.Run()

        Dim fulllist As List(Of Stock.Stdetail) = qrystd.List.ToList



        sti.loadMain_Unit() 'might be the best thinmg to order by

        sti.loadBuying_Unit()

        Dim Ipr_main As Stock.Stock_Unit_Price = sti.Main_Unit
        Dim Ipr_buying As Stock.Stock_Unit_Price = sti.Buying_Unit

        For Each st As Stock.Stdetail In fulllist


            st.SuspendPropertyChangeEvent()

            ' Rows whose unit is the main or buying unit get those already loaded unit objects;
            ' other rows load their own unit in the next loop.
            If st.unitno = Ipr_main.priceno Then st.setUnit(Ipr_main)
            If st.unitno = Ipr_buying.priceno Then st.setUnit(Ipr_buying)


        Next


        Dim qty As Decimal = 0
        Dim tqty As Decimal = 0
        Dim onhand As Decimal = 0


        ' The running total starts from the on-hand quantity at the end of the day before
        ' date_from.
        onhand = Stock.StMasterStatic.Calculate_StockOnHand(ddx, stockno, , date_from.AddDays(-1), , )

        For Each st As Stock.Stdetail In fulllist
            st.loadUnit()
            ' Quantities are converted into base units through the unit's unit_quantity before
            ' being added to the running total.
            qty = st.qty * st.Unit.unit_quantity

            onhand += qty ' this is how it was back then.

            ' A row qualifies by quantity alone: an outgoing INV movement that leaves the running
            ' on-hand below zero. E.g. on-hand 2 and an invoice row of -3 units gives -1, so that
            ' row is returned.
            If st.qty < 0 And onhand < 0 And st.module_ = "INV" Then
                stlist.Add(st)

            End If
        Next
        Return stlist

    End Function


    ''' <summary>
    ''' Return the items sold belew cost incraits
    ''' At the moment, just estimate same as above...
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <returns></returns>
    Public Function SoldBelowCostDetail(ddx As MelreDorContext, cb As SoldBelowCostDetailCallback, date_from As Date, date_to As Date) As List(Of Stock.Stdetail)

        Dim totallist As new List(of Stock.Stdetail)
        ' Every stock number with any movement dated in the range, inclusive at both ends, is
        ' checked.
        Dim liststockno As List(Of Integer) = ddx.getSQLScalarValuesInteger(
        "select distinct stockno from stdetail WHERE stdate >= @date_from AND stdate <= @date_to", New With {date_from, date_to})

        Dim count As Integer = 1

        ' All per-item reads run within one save session.
        ddx.BeginSave()
        For Each stockno As Integer In liststockno

            Dim list As List(Of Stock.Stdetail) = SoldBelowCostDetailForItem(ddx, stockno, date_from, date_to)
            totallist.AddRange(list)
            ' The callback gets a 1-based position and the total, e.g. 3 and 10 after the third of
            ' ten items.
            cb(count, liststockno.Count)
            count = count + 1
        Next
        ddx.EndSave()
        Return totallist
    End Function

    ''' <summary>
    ''' Progress callback signature used by SoldBelowCostDetail.
    ''' </summary>
    Public Delegate Sub SoldBelowCostDetailCallback(pos As Integer, count As Integer)
End Class

End Namespace
