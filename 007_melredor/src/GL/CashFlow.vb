Imports AppCore

Namespace GL
Public Class CashFlow

	Public Property UnifiedList As List(Of StatementEntry)

	Private Property bsheetCurrent As BalanceSheet
	Private Property bsheetPrev As BalanceSheet

	Public Property DateCurrent As Date
	Public Property DatePrevious As Date

	Public Property Capital As StatementEntry
    Public Property NetChange As StatementEntry
    Public Property Diff As StatementEntry

    ''' <summary>
    ''' Builds two periods of MonthDiff months each. The current one ends at pEnd, and the previous
    ''' one ends on the last day of the month MonthDiff months earlier. Each row holds previous,
    ''' current and change in Amount_1, Amount_2 and Amount_3.
    ''' </summary>
    Sub New(pBegin As Date, pEnd As Date, _branchno As Integer?)
        Dim spredC = 1000
        Dim ShowUnposted = False
        UnifiedList = New List(Of StatementEntry)
        Dim MonthDiff = Utils.DateDiffInMonths(pBegin, pEnd) + 1

        Dim dateA = pEnd
        '  first day of current month
        Dim dateB = Utils.DateFirstDayOfMonth(pEnd)
        '  last day of last month
        Dim dateC = Utils.DateLastDayOfMonth(dateB.AddMonths(-MonthDiff))
        '  I'm sure there's a more logical way to do this,but,
        '  we are counting all the columns here which may overlap over
        '  chronological boundries, first we calculate the last column, in this case C
        '  so 1-6 for instance = 6 return December -1 year
        '  1-7 = 7, return November -1 year

        '  you can also send dateC to the Income statement to get YTD,
        '  this isn't so easy when dealing with a fraction of a year though
        '  version1 : only use 1 and 12 month sets, unless you need to compare YTD of two or more financial years
        '  this will get people used to how it's currently done,
        '  in version2 use a function to pass through the column labels so it's more flexible

        '  current balance sheet:	end	  - start  + spreadcolumns
        '  previous balance sheet:	end-1 - start  + spreadcolumns
        DateCurrent = dateA
        DatePrevious = dateC

		' request least amount of data to speed up sql request

		bsheetCurrent = New BalanceSheet(dateA, _branchno, spredC, ShowUnposted, Nothing, Nothing, False, Nothing)
		bsheetPrev = New BalanceSheet(dateC, _branchno, spredC, ShowUnposted, Nothing, Nothing, False, Nothing)

		' With pEnd in June and MonthDiff 6, the current income statement starts on the first of
		' January. dateC is then the last day of December, so the previous one starts on the first
		' of July. Both cover six whole months.
		Dim isStart = Utils.DateFirstDayOfMonth(dateA.AddMonths(-(MonthDiff - 1)))
		Dim incomeCurrent = New IncomeStatement(isStart, dateA, _branchno, spredC, Nothing, Nothing, Nothing)

		isStart = Utils.DateFirstDayOfMonth(dateC.AddMonths(-(MonthDiff - 1)))
        Dim incomePrevious = New IncomeStatement(isStart, dateC, _branchno, spredC, Nothing, Nothing, Nothing)

		dateB = Utils.DateFirstDayOfMonth(pEnd)
        '  last day of last year
        Dim dateE = Utils.DateLastDayOfMonth(dateB.AddMonths(-MonthDiff * 2))

        isStart = Utils.DateFirstDayOfMonth(dateE.AddMonths(-(MonthDiff - 1)))

        UnifiedList.Clear()

        '  HEADER for bookmark
        Dim hedr = Function(name As String)
                       Dim t As New StatementEntry
                       t.Name = name
                       t.IsSectionHeader = True
                       ' A header's ID is its position in UnifiedList, spacers included.
                       t.ID = UnifiedList.Count
                       UnifiedList.Add(t)
                       ' The header lists itself as its own total, so printing adds a "Total" line
                       ' carrying the section sums.
                       t.Totals.Add(t)
                       Return t
                   End Function
        Dim addtorow = Function(header As StatementEntry, name As String, selecta As Func(Of BalanceSheet, IncomeStatement, Decimal)) As StatementEntry
                           Dim r As New StatementEntry
                           r.Name = name
                           r.Amount_1 = selecta(bsheetPrev, incomePrevious)
                           r.Amount_2 = selecta(bsheetCurrent, incomeCurrent)
                           ' Balance sheet figures are positions at a date, so the cash effect is
                           ' the movement between the two dates.
                           r.Amount_3 = r.Amount_2 - r.Amount_1
                           r.ID = header.Children.Count
                           header.Amount_1 += r.Amount_1
                           header.Amount_2 += r.Amount_2
                           header.Amount_3 += r.Amount_3
                           header.Children.Add(r)
                           Return r
                       End Function

        Dim addtototrow = Function(header As StatementEntry, name As String, selecta As Func(Of BalanceSheet, IncomeStatement, Decimal)) As StatementEntry
                              Dim r As New StatementEntry
                              r.Name = name
                              r.Amount_1 = selecta(bsheetPrev, incomePrevious)
                              r.Amount_2 = selecta(bsheetCurrent, incomeCurrent)
                              ' Income statement figures are already flows over the period, so the
                              ' current figure itself is the change. For example, a profit of 100
                              ' then 150 shows 150, not 50.
                              r.Amount_3 = r.Amount_2
                              r.ID = header.Children.Count
                              header.Amount_1 += r.Amount_1
                              header.Amount_2 += r.Amount_2
                              header.Amount_3 += r.Amount_3
                              header.Children.Add(r)
                              Return r
                          End Function

        Dim addtoothertotrow = Function(header As StatementEntry, name As String, selecta As Func(Of BalanceSheet, IncomeStatement, Decimal)) As StatementEntry
                                   '  use amount1 to temporarily store last years CL-AP
                                   Dim r As New StatementEntry
                                   r.Name = name
                                   ' selecta is never called here; the figures are read directly.
                                   ' Amount_2 takes depreciation off, and Amount_1 does not.
                                   r.Amount_1 = bsheetPrev.CurrentLiabilitiesTotal - bsheetPrev.AccountsPayableTotal
                                   r.Amount_2 = (bsheetCurrent.CurrentLiabilitiesTotal - bsheetCurrent.AccountsPayableTotal) - (incomeCurrent.typeDepreciationTotal * -1)
                                   r.Amount_3 = r.Amount_2 - r.Amount_1
                                   r.ID = header.Children.Count
                                   header.Amount_1 += r.Amount_1
                                   header.Amount_2 += r.Amount_2
                                   header.Amount_3 += r.Amount_3
                                   header.Children.Add(r)
                                   Return r
                               End Function

        Dim hTot As StatementEntry

        '  empty row spacers are created by passing Nothing in a row
        Dim hCash = hedr.Invoke("Cash Flow")

		addtorow.Invoke(hCash, "All Cash & Equivalents", Function(bs As BalanceSheet, inc As IncomeStatement) bs.CashAndEquivTotal)	'	 <-cashonhand +cashatbank+cashtransfer+cashtills

		UnifiedList.Add(Nothing)

		'  CF operating activities
		Dim hOp = hedr.Invoke("CashFlow from operating activities")
		' Depreciation's sign is flipped before adding it to profit, matching the adjustment in
		' the Current Liabilities row.
		Dim pbt = addtototrow.Invoke(hOp, "Net Profit before tax plus Depreciation", Function(bs As BalanceSheet, inc As IncomeStatement) inc.NBPT_NettProfitBeforeTax + inc.typeDepreciationTotal * -1)
		' Asset balances are negated so that a rise in an asset shows as cash used. Liability and
		' capital balances keep their sign, so a rise shows as cash gained.
		addtorow.Invoke(hOp, "Accounts Receivable", Function(bs As BalanceSheet, inc As IncomeStatement) bs.AccountsReceivableTotal * -1)  ' accounts receivable
		addtorow.Invoke(hOp, "Inventory", Function(bs As BalanceSheet, inc As IncomeStatement) bs.InventoryTotal * -1)
		addtorow.Invoke(hOp, "Accounts Payable", Function(bs As BalanceSheet, inc As IncomeStatement) bs.AccountsPayableTotal)
		addtoothertotrow.Invoke(hOp, "Current Liabilities minus Depreciation", Function(bs As BalanceSheet, inc As IncomeStatement) (bs.CurrentLiabilitiesTotal - bs.AccountsPayableTotal) - (inc.typeDepreciationTotal * -1))
        addtorow.Invoke(hOp, "Current Assets", Function(bs As BalanceSheet, inc As IncomeStatement) bs.typeCurrentAssetsTotal * -1)

		UnifiedList.Add(Nothing)

		'  CF investing activities
		Dim hInv = hedr.Invoke("Cash Flows from investing activities")
		addtorow.Invoke(hInv, "Longterm Liability", Function(bs As BalanceSheet, inc As IncomeStatement) bs.LongTermLiabilitiesTotal)
		addtorow.Invoke(hInv, "Non-Current Assets", Function(bs As BalanceSheet, inc As IncomeStatement) bs.AssetFixedNonCurrentTotal * -1)

		UnifiedList.Add(Nothing)

		'  CF financing activities
		Dim hFin = hedr.Invoke("Cash Flows from financing activities")
		Capital = addtorow.Invoke(hFin, "Capital", Function(bs As BalanceSheet, inc As IncomeStatement) bs.typeOwnersCapitalTotal)
		addtorow.Invoke(hFin, "Preferred Stock", Function(bs As BalanceSheet, inc As IncomeStatement) bs.typePrefStockTotal)
		addtorow.Invoke(hFin, "Intangible Assets", Function(bs As BalanceSheet, inc As IncomeStatement) bs.typeAssetIntangibleTotal * -1)

		UnifiedList.Add(Nothing)

		'  calculate internal values ( check balance for ==0 )
		hTot = hedr.Invoke("Total")
		' This must run after all three sections are filled, as it reads their accumulated
		' changes. Only Amount_3 is set; Amount_1 and Amount_2 stay as created.
		hTot.Amount_3 = hOp.Amount_3 + hInv.Amount_3 + hFin.Amount_3
		' Clearing Totals and the header flag prints this as a single plain row with no "Total"
		' line.
		hTot.Totals.Clear()
        hTot.IsSectionHeader = False

		' A change of exactly zero is named a decrease.
		If (hTot.Amount_3 > 0) Then
			hTot.Name = "Net Increase In Cash"
		Else
			hTot.Name = "Net Decrease In Cash"
		End If
		Me.NetChange = hTot

		'  check difference
		hTot = hedr.Invoke("Diff")
		' The cash section holds only the cash row, so its Amount_3 is the actual cash movement.
		' Diff is zero when the three sections account for it. NetChange must be set before this
		' line.
		hTot.Amount_3 = hCash.Amount_3 - Me.NetChange.Amount_3
		hTot.Totals.Clear()
        hTot.IsSectionHeader = False
		Diff = hTot
	End Sub

	Public Sub PrintToConsole()
        Console.WriteLine("PTC: Cash Flow")
        Console.WriteLine("--------------")
		Console.WriteLine("Current:{0:dd MMM yyyy}", DateCurrent)
		Console.WriteLine("Prev:{0:dd MMM yyyy}", DatePrevious)

		Dim ctable = New ConsoleTableBuilder("description", "Prev", "Current", "Change")
		ctable.suppressHeader = True
		ctable.setColumnSettings("description", 35, ConsoleTableBuilder.ConsoleTextColumnAlignment.Left, Nothing)
		ctable.setColumnSettings("Prev", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
		ctable.setColumnSettings("Current", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
		ctable.setColumnSettings("Change", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
		ctable.BeginSection()
		For Each row In Me.UnifiedList
			' Nothing entries are spacers and print as a blank line.
			If row Is Nothing Then
				Console.WriteLine()
			Else
				If row.IsSectionHeader Then
					ctable.EndSection()
					ctable.Write(row.Name, row.Amount_1, row.Amount_2, row.Amount_3)
					ctable.BeginSection()
				Else
					ctable.Write(row.Name, row.Amount_1, row.Amount_2, row.Amount_3)
				End If
				ctable.BeginSection()
				For Each col In row.Children
					ctable.Write(col.Name, col.Amount_1, col.Amount_2, col.Amount_3)
                Next
                ' For a header this prints its sums a second time, labelled Total, since the
                ' header is in its own Totals.
                For Each t In row.Totals
                    ctable.Write("Total", t.Amount_1, t.Amount_2, t.Amount_3)
                Next
                ctable.EndSection()
            End If
		Next

	End Sub


End Class

End Namespace
