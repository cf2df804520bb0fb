' Replaces stock detail history up to the end of the archive month with balance rows that carry
' each stock item's quantity and average cost forward. Before refreshes the aggregate table,
' values every stock number at month end and today through StockValuator, and builds the balance
' rows in the shared details list. Archive deletes the old rows, After saves the held rows under
' one audit number, and Verify revalues the stock and compares it against the snapshots from
' Before. Calls must run in that order, because each later step reads the stocknolist,
' ValuesBefore, ValuesToday or details that Before filled.
Imports melredor
Imports AppCore

Partial Public Class StockArchiver
    Inherits ArchiverBase
    Implements IArchiver

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Name As String = "Stock" Implements IArchiver.Name
    Public Property ArchiveDate As Date Implements IArchiver.ArchiveDate

    ''' <summary>
    ''' Both maps are keyed by stock number, each holding one row per result from
    ''' stock_warehouse_levels. ValuesBefore is the month-end snapshot and ValuesToday the current
    ''' one, and Verify uses them as its baseline after the deletion.
    ''' </summary>
    Dim ValuesBefore, ValuesToday As Dictionary(Of Integer, List(Of Queries.StockValueAtDate))
    ''' <summary>
    ''' Filled by Before and consumed then cleared by After, so it holds the pending balance rows
    ''' between those two calls.
    ''' </summary>
    Dim details As New List(Of Stock.Stdetail)
    ''' <summary>
    ''' Kept so that Verify values exactly the stock numbers that existed before the deletion,
    ''' rather than re-querying stdetail afterwards.
    ''' </summary>
    Dim stocknolist As List(Of Integer)
    Public Sub Before(ddx As MelreDorContext) Implements IArchiver.Before

        'Do this first - because aggregate table must be recalculated before progressing
        With New Stock.StMasterMaintenance
            AddHandler .Progress, Sub(taskperc As Integer, ByVal taskmsg As String)
                                      Prg(String.Format("Maintenance:{0}", taskmsg))
                                  End Sub
            .Run(ddx)
        End With


        ' The same cut-off that Archive passes to its delete, so the balance rows are dated on the
        ' last day covered by the deletion.
        Dim EndOfMonth As Date = Utils.DateLastDayOfMonth(Me.ArchiveDate)
        Prg("Get Stock List")
        ' Only stock numbers that have at least one stdetail row are valued; items with no detail
        ' history get no balance rows.
        stocknolist = ddx.getSQLScalarValuesInteger("select distinct stockno from stdetail", Nothing)
        ' Each valuator runs on a new context built from ddx and shares the master cancellation
        ' token, so a cancel stops the valuation part-way.
        With New StockValuator(EndOfMonth)
            .AddRange(stocknolist, True)
            AddHandler .Progress, Sub(taskperc As Integer, ByVal taskmsg As String)
                                      Prg(String.Format("{1:yyyy-MM-dd} Calc {0}", taskmsg, EndOfMonth))
                                  End Sub
            .cts = Master.cts
            .Run(Main.newMelreDorContext(ddx))
            ValuesBefore = .GetResultLookup()
        End With
        With New StockValuator(Date.Today)
            .AddRange(stocknolist, True)
            AddHandler .Progress, Sub(taskperc As Integer, ByVal taskmsg As String)
                                      Prg(String.Format("{1:yyyy-MM-dd} Calc {0}", taskmsg, Date.Today))
                                  End Sub
            .cts = Master.cts
            .Run(Main.newMelreDorContext(ddx))
            ValuesToday = .GetResultLookup()
        End With
        ' On cancel the method returns with details still empty, so a following After saves no
        ' balance rows.
        If Master.CancellationRequested Then
            Return
        End If

        Prg("Capture Stock Levels")

        ' Rows within a stock number differ by warehouse and unit, and each row is turned into its
        ' own balance rows.
        For Each stockno In ValuesBefore.Keys
            Dim newitem As Stock.Stdetail
            For Each stockValueBefore In ValuesBefore(stockno)
                'Skip stock that has no qty no value 
                If stockValueBefore.each_quantity_on_hand = 0 AndAlso stockValueBefore.avgcost = 0 Then
                    Continue For
                End If
                ' For zero or negative on-hand stock, a +1 and a -1 row net to no quantity but
                ' still record a cost price at the cut-off date. For example, avgcost 2.5 with
                ' unit_quantity 12 puts costprice 30 on both rows.
                If stockValueBefore.each_quantity_on_hand <= 0 Then
                    newitem = New Stock.Stdetail
                    newitem.branchno = ddx.DefaultBranchNo
                    newitem.description = $"Archive Balance Neg/Zero Stock AvgCost {EndOfMonth:dd MMM yyyy}"
                    newitem.reference = newitem.description
                    newitem.editdate = Date.Now
                    newitem.stdate = EndOfMonth
                    newitem.module_ = "ARC"
                    newitem.stockno = stockValueBefore.stockno
                    newitem.unitno = stockValueBefore.unitno
                    newitem.warehouseno = stockValueBefore.warehouseno
                    newitem.usereditno = ddx.ActiveUserNo
                    newitem.qty = 1
                    newitem.costprice = stockValueBefore.avgcost * stockValueBefore.unit_quantity
                    details.Add(newitem)

                    newitem = New Stock.Stdetail
                    newitem.branchno = ddx.DefaultBranchNo
                    newitem.description = $"Archive Balance Neg/Zero Stock AvgCost {EndOfMonth:dd MMM yyyy}"
                    newitem.reference = newitem.description
                    newitem.editdate = Date.Now
                    newitem.stdate = EndOfMonth
                    newitem.module_ = "ARC"
                    newitem.stockno = stockValueBefore.stockno
                    newitem.unitno = stockValueBefore.unitno
                    newitem.warehouseno = stockValueBefore.warehouseno
                    newitem.usereditno = ddx.ActiveUserNo
                    newitem.qty = -1
                    newitem.costprice = stockValueBefore.avgcost * stockValueBefore.unit_quantity
                    details.Add(newitem)

                End If

                ' A negative on-hand row gets the pair above and this balance row as well, while a
                ' zero on-hand row gets only the pair.
                If stockValueBefore.each_quantity_on_hand <> 0 Then
                    newitem = New Stock.Stdetail
                    newitem.branchno = ddx.DefaultBranchNo
                    newitem.description = $"Archive Balance {EndOfMonth:dd MMM yyyy}"
                    newitem.reference = newitem.description
                    newitem.editdate = Date.Now
                    newitem.stdate = EndOfMonth
                    newitem.module_ = "ARC"
                    newitem.stockno = stockValueBefore.stockno
                    newitem.unitno = stockValueBefore.unitno
                    newitem.warehouseno = stockValueBefore.warehouseno
                    newitem.usereditno = ddx.ActiveUserNo
                    ' The test above uses each_quantity_on_hand, but the balance quantity is
                    ' quantity_on_hand, so the row carries the quantity in that unit.
                    newitem.qty = stockValueBefore.quantity_on_hand
                    newitem.costprice = stockValueBefore.avgcost * stockValueBefore.unit_quantity
                    ' The stock value goes to debit for a positive quantity and otherwise to
                    ' credit, always as an absolute amount. For example, quantity -4 with
                    ' avgcost_stockvalue -40 gives credit 40.
                    If newitem.qty > 0 Then
                        newitem.debit = Math.Abs(stockValueBefore.avgcost_stockvalue)
                    Else
                        newitem.credit = Math.Abs(stockValueBefore.avgcost_stockvalue)
                    End If
                    details.Add(newitem)
                End If
            Next
        Next

    End Sub

    Public Sub Archive(ddx As MelreDorContext) Implements IArchiver.Archive
        ' Removes every detail row dated on or before month end, including the rows Before just
        ' valued. The balance rows only exist in memory until After saves them.
        ddx.runSQL("delete from stdetail where stdate <= @gdate", New With {.gdate = Utils.DateLastDayOfMonth(ArchiveDate)})
        ' This delete has no date condition and removes every stock take row without an audit
        ' number.
        ddx.runSQL("delete from STOCK_TAKE where AUDITNO is null")
    End Sub

    Public Sub After(ddx As MelreDorContext) Implements IArchiver.After

        ' All balance rows are saved inside one BeginSave/EndSave bracket and stamped with a
        ' single audit number, so the whole archive batch can be traced as one.
        ddx.BeginSave(False, False, Nothing, Nothing)

        Dim archAuditNo As Integer = CInt(ddx.getAuditNo("STDETAIL ARCHIVE"))
        Dim total = details.Count
        Dim ctr As Integer = 0
        For Each detail In details
            ctr += 1
            Prg($"{ctr} of {total}")
            detail.auditno = archAuditNo
            ddx.Save(detail)
        Next
        ' Clearing the list means a second call to After saves nothing again.
        details.Clear()
        ddx.EndSave(False)
    End Sub

    ''' <summary>
    ''' Recomputes both valuations over the saved stock list after the deletion and saving. It
    ''' throws InvalidBizException when a stock number or warehouse row from the snapshot is
    ''' missing, and otherwise leaves the comparison to the ArchiverUtils assertions.
    ''' </summary>
    Public Sub Verify(ddx As MelreDorContext) Implements IArchiver.Verify

        Prg("Get Stock List")
        Dim EndOfMonth As Date = Utils.DateLastDayOfMonth(Me.ArchiveDate)

        Prg("Calc Levels")
        Dim CurrentValuesAfter As Dictionary(Of Integer, List(Of Queries.StockValueAtDate))
        With New StockValuator(EndOfMonth)
            .AddRange(stocknolist, True)
            AddHandler .Progress, Sub(taskperc As Integer, ByVal taskmsg As String)
                                      Prg(String.Format("{1:yyyy-MM-dd} Calc {0}", taskmsg, EndOfMonth))
                                  End Sub
            .cts = Master.cts
            .Run(Main.newMelreDorContext(ddx))
            CurrentValuesAfter = .GetResultLookup()
        End With


        Dim CurrentValuesToday As Dictionary(Of Integer, List(Of Queries.StockValueAtDate))
        With New StockValuator(Date.Today)
            .AddRange(stocknolist, True)
            AddHandler .Progress, Sub(taskperc As Integer, ByVal taskmsg As String)
                                      Prg(String.Format("{1:yyyy-MM-dd} Calc {0}", taskmsg, Date.Today))
                                  End Sub
            .cts = Master.cts
            .Run(Main.newMelreDorContext(ddx))
            CurrentValuesToday = .GetResultLookup()
        End With

        Prg("Comparing")
        Dim ctr As Integer = 0
        ' ctr keeps counting through the second loop, while total stays at the count of the
        ' month-end map.
        Dim total As Integer = ValuesBefore.Count

        Dim SortedStockNoBefore As List(Of Integer) = ValuesBefore.Keys.ToList
        SortedStockNoBefore.Sort()

        ' Stock numbers are sorted so that progress and the first failure come in a stable order.
        For Each stockno In SortedStockNoBefore
            ctr += 1
            Prg("Compare {0} of {1}", ctr, total)
            For Each st As melredor.Queries.StockValueAtDate In ValuesBefore(stockno)
                If CurrentValuesAfter.ContainsKey(stockno) Then
                    Dim stockValueFound As Boolean = False
                    For Each curr As Queries.StockValueAtDate In CurrentValuesAfter(stockno)
                        ' Rows are matched on stock number and warehouse only, and the first match
                        ' wins, so unitno is not part of the match.
                        If st.stockno = curr.stockno AndAlso st.warehouseno = curr.warehouseno Then
                            ' Quantity must match exactly. Average cost and stock value are only
                            ' compared, with tolerance 5, when the current quantity is positive,
                            ' because zero or negative stock was carried by the cost-only pair.
                            ArchiverUtils.AssertAreEqual(stockno, st.quantity_on_hand, curr.quantity_on_hand)
                            If curr.quantity_on_hand > 0 Then
                                ArchiverUtils.AssertAreWithin($"stcode:{st.stcode}", st.avgcost, curr.avgcost, 5D)
                                ArchiverUtils.AssertAreWithin($"stcode:{st.stcode}", st.avgcost_stockvalue, curr.avgcost_stockvalue, 5D)
                            End If
                            stockValueFound = True
                            Exit For
                        End If
                    Next
                    If Not stockValueFound Then
                        Throw New InvalidBizException($"Stock Value For {st.description1} Not Found")
                    End If
                Else
                    Throw New InvalidBizException($"Stock No {stockno} Not Found After")
                End If
            Next
        Next

        Dim SortedStockNoToday As List(Of Integer) = ValuesToday.Keys.ToList
        SortedStockNoToday.Sort()
        ' The today comparison checks only quantity, with tolerance 1, against the snapshot taken
        ' before the deletion.
        For Each stockno In SortedStockNoToday
            ctr += 1
            Prg("Compare {0} of {1}", ctr, total)
            For Each st As melredor.Queries.StockValueAtDate In ValuesToday(stockno)
                If CurrentValuesToday.ContainsKey(stockno) Then
                    Dim stockValueFound As Boolean = False
                    For Each curr As Queries.StockValueAtDate In CurrentValuesToday(stockno)
                        If st.stockno = curr.stockno AndAlso st.warehouseno = curr.warehouseno Then
                            ArchiverUtils.AssertDifferenceLessThan(st.stockno, st.quantity_on_hand, curr.quantity_on_hand, 1D)
                            stockValueFound = True
                            Exit For
                        End If
                    Next
                    If Not stockValueFound Then
                        Throw New InvalidBizException($"Stock Value For {st.description1} Not Found")
                    End If
                Else
                    Throw New InvalidBizException($"Stock No {stockno} Not Found After")
                End If
            Next
        Next

    End Sub

End Class

''' <summary>
''' Values a set of stock numbers at one fixed date. Each stock number added is a work item for
''' ProduceItem, and the rows it yields are collected in ResultValues for GetResultLookup to group.
''' </summary>
Public Class StockValuator
    Inherits MultiConsumerTaskWithDBAndMultiResult(Of Integer, Queries.StockValueAtDate)

    Private EDate As Date
    Public Sub New(ByVal d As Date)
        Me.EDate = d
        Me.UseSavepoints = True
    End Sub
    ''' <summary>
    ''' Groups the flat results by stock number in result order. For example, three warehouse rows
    ''' for stock 7 become key 7 with a list of three, and a stock number with no rows gets no key
    ''' at all.
    ''' </summary>
    Public Function GetResultLookup() As Dictionary(Of Integer, List(Of Queries.StockValueAtDate))
        Dim ret As New Dictionary(Of Integer, List(Of Queries.StockValueAtDate))
        For Each resultItem In ResultValues
            If Not ret.ContainsKey(resultItem.stockno) Then
                ret(resultItem.stockno) = New List(Of Queries.StockValueAtDate)
            End If
            ret(resultItem.stockno).Add(resultItem)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Calls the database function stock_warehouse_levels for one stock number at EDate and streams
    ''' the mapped rows from a data reader. Because this is an iterator, the query only runs when
    ''' the caller enumerates it.
    ''' </summary>
    Public Overrides Iterator Function ProduceItem(ddx As MelreDorContext, stockno As Integer) As IEnumerable(Of Queries.StockValueAtDate)
        Dim cmd As DDCommand = ddx.NewCommand
        cmd.CommandText = "SELECT *
from stock_warehouse_levels(@STOCKNO,@EDATE ) "
        cmd.param("@STOCKNO", stockno)
        cmd.param("@EDATE", Me.EDate)

        For Each ret In cmd.getEnumerableUsingDataReader(Of Queries.StockValueAtDate)
            Yield ret
        Next

    End Function
End Class
