' Holds a twelve-month budget as a flat list of entries linked by ParentID, and recalculates,
' saves, exports and prints it. UpdateSums is the core: it rolls monthly targets from non-header
' children into section headers and runs each entry's year-to-date calculation. It then derives
' the fixed summary lines of an income statement or a balance sheet, chosen by Mode, using the IDs
' held by inc12 or bs12. The lookup helpers scan Entries linearly and fetch those lines
' throughout. Save writes the monthly budget records between BeginSave and EndSave, while
' WriteToXLSX and PrintToConsole output each entry's own data.
Imports AppCore
Imports OfficeOpenXml

Namespace GL
Public Class Budget12

    ''' <summary>
    ''' Flat list of all lines; the hierarchy exists only through ParentID, and each entry's
    ''' _budgets is indexed by month position 1 to 12.
    ''' </summary>
    Public Property Entries As List(Of Budget12Entry)
    ''' <summary>
    ''' Supplies the IDs of the fixed income statement lines; UpdateSums needs it when Mode is
    ''' IncomeStatement, and GrossProfitID reads it in any mode.
    ''' </summary>
    Public inc12 As IncomeStatement12
    ''' <summary>
    ''' Supplies the IDs of the fixed balance sheet lines; UpdateSums reads it only when Mode is not
    ''' IncomeStatement.
    ''' </summary>
    Public bs12 As BalanceSheet12
    ''' <summary>
    ''' Passed unchanged to every CalcYTD and CalcYTDBalancheSheet call, so it sets where the
    ''' year-to-date totals begin.
    ''' </summary>
    Public Property YearToDateStart As Date
    ''' <summary>
    ''' Decides in UpdateSums whether income statement or balance sheet totals are derived and which
    ''' year-to-date routine runs.
    ''' </summary>
    Public Property Mode As Budget12Mode

    ''' <summary>
    ''' Saves every month record of every entry in one save batch, opened before the loop and closed
    ''' after it.
    ''' </summary>
    Public Sub Save(ddx As MelreDorContext)

        ddx.BeginSave(False, False, Nothing, Nothing)

        For Each entry In Entries

            For Each b In entry._budgets.Values
                ' A record with both glbudgetno and target at zero is skipped, so months never
                ' given a budget or a record number produce no save.
                If b.glbudgetno <> 0 Or b.target <> 0 Then
                    ddx.Save(b)
                End If
            Next

        Next

        ddx.EndSave(False)


    End Sub

    ''' <summary>
    ''' Linear scan returning the first entry with a matching ID, or Nothing when none matches, so
    ''' callers that dereference the result need the ID to exist.
    ''' </summary>
    Public Function FindByID(ID As Integer) As Budget12Entry

        For Each entry In Entries
            If entry.ID = ID Then Return entry
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Same linear first-match search as FindByID, keyed on AccountNo, returning Nothing when no
    ''' entry matches.
    ''' </summary>
    Public Function FindByAccountNo(accno As Integer) As Budget12Entry

        For Each entry In Entries
            If entry.AccountNo = accno Then Return entry
        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Returns direct children only, in list order; entries whose ParentID is Nothing never compare
    ''' equal, so no root entry is returned.
    ''' </summary>
    Public Function FindChildren(parentID As Integer) As List(Of Budget12Entry)

        Dim res As New List(Of Budget12Entry)

        For Each entry In Entries
            If entry.ParentID = parentID Then res.Add(entry)
        Next

        Return res

    End Function

    ''' <summary>
    ''' Returns the entry with the given ID followed by its ancestors, nearest first, by recursing
    ''' on each ParentID until an entry with no parent is reached.
    ''' </summary>
    Public Function FindParents(parentID As Integer) As List(Of Budget12Entry)

        Dim res As New List(Of Budget12Entry)

        For Each entry In Entries
            If entry.ID = parentID Then
                res.Add(entry)
                If entry.ParentID IsNot Nothing Then
                    res.AddRange(FindParents(entry.ParentID.Value))
                End If
            End If
        Next

        Return res

    End Function


    ''' <summary>
    ''' Income statement gross profit line ID as a string; reads inc12, so it needs inc12 set even
    ''' in balance sheet mode.
    ''' </summary>
    Public ReadOnly Property GrossProfitID As String
        Get
            Return CStr(inc12.GrossProfit.ID)
        End Get
    End Property

    ''' <summary>
    ''' Recalculates all monthly targets and year-to-date figures in place; it must run after
    ''' children change, since header, summary and margin lines hold only derived values.
    ''' </summary>
    Public Sub UpdateSums()

        For Each parent In Entries
            If parent.IsSectionHeader Then
                ' Each header is rebuilt month by month: cleared, then refilled from its children.
                For i = 1 To 12

                    ' The two linked totals are not cleared with their own header pass, so amounts
                    ' accumulated into them while processing the linked sales header are not
                    ' wiped.
                    If Mode = Budget12Mode.IncomeStatement AndAlso inc12.HasLinkedSales AndAlso
                    (parent.ID = inc12.LinkedSalesTotal.ID Or parent.ID = inc12.LinkedCostOfSalesTotal.ID) Then
                        'do nothing - this entry will be calc'd v.1

                    Else

                        parent._budgets(i).target = 0

                    End If

                    If Mode = Budget12Mode.IncomeStatement AndAlso inc12.HasLinkedSales AndAlso parent.ID = inc12.LinkedSales.ID Then
                        'so.. for children of Linked Sales, lets clear the sum totals
                        ' Sales and COS, and Linked sales.. so these values are ACCUMULATED later
                        FindByID(inc12.LinkedSalesTotal.ID)._budgets(i).target = 0
                        FindByID(inc12.LinkedCostOfSalesTotal.ID)._budgets(i).target = 0
                    End If

                    ' For every header and month the whole list is scanned for children, so the
                    ' cost grows with the square of the entry count.
                    For Each child In Entries
                        If child.ParentID = parent.ID Then

                            ' Header children are skipped, so a nested section header adds nothing
                            ' to its parent; only posting lines are summed.
                            If child.IsSectionHeader Then
                                Continue For
                            End If

                            'for income statements, historically we set the parent value = child value
                            'but for income statements, we need specific code
                            If Mode = Budget12Mode.IncomeStatement AndAlso inc12.HasLinkedSales AndAlso parent.ID = inc12.LinkedSales.ID Then

                                Dim parentEntry = FindByID(inc12.LinkedSalesTotal.ID)
                                Dim sisterEntry = FindByID(inc12.LinkedCostOfSalesTotal.ID)


                                ' Each linked subaccount is rebuilt from its grandchildren: for
                                ' example, a sales grandchild of 100 and a cos grandchild of 60
                                ' give the child 100 − 60 = 40, add 100 to the linked sales total
                                ' and 60 to the linked cost of sales total, and the child's 40
                                ' then goes into the linked sales header.
                                child._budgets(i).target = 0

                                'now lets accumulate the linked subaccount into the right places
                                'for income statement - we don't want a running total - just the total
                                For Each grandchild In Entries
                                    If grandchild.ParentID = child.ID Then
                                        If grandchild.Tag = "sales" Then
                                            parentEntry._budgets(i).target += grandchild._budgets(i).target
                                            child._budgets(i).target += grandchild._budgets(i).target
                                        ElseIf grandchild.Tag = "cos" Then
                                            sisterEntry._budgets(i).target += grandchild._budgets(i).target
                                            child._budgets(i).target -= grandchild._budgets(i).target
                                        End If
                                    End If
                                Next

                            End If

                            'children are added to the parent
                            parent._budgets(i).target += child._budgets(i).target
                        End If
                    Next
                Next
            End If
        Next

        'Total the YTD amounts..
        For Each budgetEntry In Entries
            ' First year-to-date pass, run once header sums exist but before the summary lines
            ' below are derived.
            If Mode = Budget12Mode.IncomeStatement Then
                budgetEntry.CalcYTD(YearToDateStart)
            Else
                budgetEntry.CalcYTDBalancheSheet(YearToDateStart)
            End If
        Next

        'special calculations for income statement
        If Mode = Budget12Mode.IncomeStatement Then


            'for the income statement, we don't include the sales and cos summary account in the gross prof type calculations
            'The gross profit does something different.. if sales and COS are revenue and cos.. then this is for the revenue and COS accounts only
            'if sales and COS are converted to linked accounts, then the sum of all linked accounts are included
            Dim grossProfit = FindByID(inc12.GrossProfit.ID)
            Dim sales = FindByID(inc12.Sales.ID)
            Dim cos = FindByID(inc12.CostOfSales.ID)
            Dim operatingIncome = FindByID(inc12.OperatingIncome.ID)
            Dim operatingExpenses = FindByID(inc12.OperatingExpenses.ID)
            Dim nettOpProfit = FindByID(inc12.NettOperatingProfit.ID)
            Dim nonOpIncome = FindByID(inc12.NonOperatingIncome.ID)
            Dim nonOpExpenses = FindByID(inc12.NonOperatingExpenses.ID)
            Dim profitBeforeTax = FindByID(inc12.NettProfitBeforeTax.ID)
            Dim taxExpense = FindByID(inc12.IncomeTaxExpense.ID)
            Dim profitAfterTax = FindByID(inc12.NettProfitAfterTax.ID)
            Dim gpMarginPct = FindByID(inc12.GrossProfitMargin.ID)
            Dim netMarginPct = FindByID(inc12.NettProfitMargin.ID)

            For i = 1 To 12
                ' Summary lines are chained in order, each built from the one before; with sales
                ' 1000 and cos −600, gross profit is 400, and operating, non-operating and tax
                ' lines are then added on.
                grossProfit._budgets(i).target = sales._budgets(i).target + cos._budgets(i).target
                nettOpProfit._budgets(i).target = grossProfit._budgets(i).target + (operatingIncome._budgets(i).target + operatingExpenses._budgets(i).target)
                profitBeforeTax._budgets(i).target = nettOpProfit._budgets(i).target + (nonOpIncome._budgets(i).target + nonOpExpenses._budgets(i).target)
                profitAfterTax._budgets(i).target = profitBeforeTax._budgets(i).target + taxExpense._budgets(i).target

                ' A margin is written only when its denominator is nonzero; otherwise the month
                ' keeps whatever value the line already held. With sales 1000 and gross profit 400
                ' the margin is 40.00.
                If sales._budgets(i).target <> 0 Then
                    gpMarginPct._budgets(i).target = Math.Round((grossProfit._budgets(i).target / sales._budgets(i).target) * 100, 2)
                End If

                If (sales._budgets(i).target + nonOpIncome._budgets(i).target + operatingIncome._budgets(i).target) <> 0 Then
                    netMarginPct._budgets(i).target = Math.Round((profitBeforeTax._budgets(i).target / (sales._budgets(i).target + nonOpIncome._budgets(i).target + operatingIncome._budgets(i).target)) * 100, 2)
                End If

            Next

            'Total the YTD amounts..
            For Each budgetEntry In Entries
                ' Second year-to-date pass, needed so the summary and margin lines derived above
                ' carry year-to-date totals matching their new monthly values.
                budgetEntry.CalcYTD(YearToDateStart)
            Next

            'if this is an income statement with linked sales/cos
            'the grossprofit needs to be handled differently
            'here is the special handling
            If inc12.HasLinkedSales Then

                Dim linkedSales = FindByID(inc12.LinkedSales.ID)
                Dim linkedSalesTotal = FindByID(inc12.LinkedSalesTotal.ID)
                Dim sisterEntry = FindByID(inc12.LinkedCostOfSalesTotal.ID)

                For i = 1 To 12
                    ' With linked accounts, the linked sales subtotal joins gross profit and the
                    ' linked sales total joins the margin denominators; for example, sales 1000,
                    ' cos −600, linked sales 40 and linked sales total 100 give gross profit 440
                    ' and a margin of 440 / 1100 × 100 = 40.00.
                    grossProfit._budgets(i).target = sales._budgets(i).target + cos._budgets(i).target + linkedSales._budgets(i).target
                    Try
                        gpMarginPct._budgets(i).target = Math.Round((grossProfit._budgets(i).target / (sales._budgets(i).target + linkedSalesTotal._budgets(i).target)) * 100, 2)
                    Catch ex As DivideByZeroException
                        gpMarginPct._budgets(i).target = 0
                    End Try

                    Try
                        netMarginPct._budgets(i).target = Math.Round((profitBeforeTax._budgets(i).target / (sales._budgets(i).target + linkedSalesTotal._budgets(i).target + nonOpIncome._budgets(i).target + operatingIncome._budgets(i).target)) * 100, 2)
                    Catch ex As DivideByZeroException
                        netMarginPct._budgets(i).target = 0
                    End Try
                Next

                ' Gross profit's year-to-date figures are recalculated because its monthly values
                ' were just replaced.
                grossProfit.CalcYTD(YearToDateStart)

                'need to recalc the gross profit against sales not having COS
                'so we take it out of the normal ytd calcs, recalc margin based on sales rather than just sales - then add again

                Try
                    ' Year-to-date and full-year margins are overwritten with the ratio of the
                    ' matching totals, so they reflect accumulated profit over accumulated sales
                    ' rather than what CalcYTD produced; a caught DivideByZeroException leaves 0.
                    gpMarginPct.YearToDateBudget = Math.Round((grossProfit.YearToDateBudget / (sales.YearToDateBudget + linkedSalesTotal.YearToDateBudget)) * 100, 2)
                Catch ex As DivideByZeroException
                    gpMarginPct.YearToDateBudget = 0
                End Try

                Try
                    netMarginPct.YearToDateBudget = Math.Round((profitBeforeTax.YearToDateBudget / (sales.YearToDateBudget + linkedSalesTotal.YearToDateBudget + nonOpIncome.YearToDateBudget + operatingIncome.YearToDateBudget)) * 100, 2)
                Catch ex As DivideByZeroException
                    netMarginPct.YearToDateBudget = 0
                End Try

                Try
                    gpMarginPct.YearToDateActual = Math.Round((grossProfit.YearToDateActual / (sales.YearToDateActual + linkedSalesTotal.YearToDateActual)) * 100, 2)
                Catch ex As DivideByZeroException
                    gpMarginPct.YearToDateActual = 0
                End Try

                Try
                    netMarginPct.YearToDateActual = Math.Round((profitBeforeTax.YearToDateActual / (sales.YearToDateActual + linkedSalesTotal.YearToDateActual + nonOpIncome.YearToDateActual + operatingIncome.YearToDateActual)) * 100, 2)
                Catch ex As DivideByZeroException
                    netMarginPct.YearToDateActual = 0
                End Try

                Try
                    gpMarginPct.YearBudget = Math.Round((grossProfit.YearBudget / (sales.YearBudget + linkedSalesTotal.YearBudget)) * 100, 2)
                Catch ex As DivideByZeroException
                    gpMarginPct.YearBudget = 0
                End Try

                Try
                    netMarginPct.YearBudget = Math.Round((profitBeforeTax.YearBudget / (sales.YearBudget + linkedSalesTotal.YearBudget + nonOpIncome.YearBudget + operatingIncome.YearBudget)) * 100, 2)
                Catch ex As DivideByZeroException
                    netMarginPct.YearBudget = 0
                End Try

            Else

                Try
                    ' Without linked accounts the same ratio-of-totals overwrite is done against
                    ' plain sales only.
                    gpMarginPct.YearToDateBudget = Math.Round((grossProfit.YearToDateBudget / sales.YearToDateBudget) * 100, 2)
                Catch ex As DivideByZeroException
                    gpMarginPct.YearToDateBudget = 0
                End Try

                Try
                    netMarginPct.YearToDateBudget = Math.Round((profitBeforeTax.YearToDateBudget / (sales.YearToDateBudget + nonOpIncome.YearToDateBudget + operatingIncome.YearToDateBudget)) * 100, 2)
                Catch ex As DivideByZeroException
                    netMarginPct.YearToDateBudget = 0
                End Try

                Try
                    gpMarginPct.YearToDateActual = Math.Round((grossProfit.YearToDateActual / sales.YearToDateActual) * 100, 2)
                Catch ex As DivideByZeroException
                    gpMarginPct.YearToDateActual = 0
                End Try

                Try
                    netMarginPct.YearToDateActual = Math.Round((profitBeforeTax.YearToDateActual / (sales.YearToDateActual + nonOpIncome.YearToDateActual + operatingIncome.YearToDateActual)) * 100, 2)
                Catch ex As DivideByZeroException
                    netMarginPct.YearToDateActual = 0
                End Try

                Try
                    gpMarginPct.YearBudget = Math.Round((grossProfit.YearBudget / sales.YearBudget) * 100, 2)
                Catch ex As DivideByZeroException
                    gpMarginPct.YearBudget = 0
                End Try

                Try
                    netMarginPct.YearBudget = Math.Round((profitBeforeTax.YearBudget / (sales.YearBudget + nonOpIncome.YearBudget + operatingIncome.YearBudget)) * 100, 2)
                Catch ex As DivideByZeroException
                    netMarginPct.YearBudget = 0
                End Try

            End If

        Else
            'for balance sheets
            Dim currAssets = FindByID(bs12.CurrentAssets.ID)
            Dim fixAssets = FindByID(bs12.FixedAssets.ID)
            Dim totAssets = FindByID(bs12.TotalAssets.ID)
            Dim currLiab = FindByID(bs12.CurrentLiabilities.ID)
            Dim longLiab = FindByID(bs12.LongTermLiabilities.ID)

            Dim ownerAc = FindByID(bs12.OwnersEquity.ID)
            Dim equity = FindByID(bs12.OwnersEquity.ID)

            Dim liabEquity = FindByID(bs12.TotalLiabilitesEquity.ID)
            Dim balance = FindByID(bs12.Balance.ID)

            ' Assets and liabilities plus equity are totalled per month and compared; current
            ' assets 500 and fixed 300 give 800, current liabilities 200, long-term 100 and equity
            ' 500 also give 800, so balance is 0.
            For i = 1 To 12
                totAssets._budgets(i).target = currAssets._budgets(i).target + fixAssets._budgets(i).target
                liabEquity._budgets(i).target = currLiab._budgets(i).target + longLiab._budgets(i).target + ownerAc._budgets(i).target
                balance._budgets(i).target = totAssets._budgets(i).target - liabEquity._budgets(i).target
            Next

            'Total the YTD amounts..
            For Each budgetEntry In Entries
                ' Rerun after the derived lines were set, so their year-to-date figures reflect
                ' the new monthly values.
                budgetEntry.CalcYTDBalancheSheet(YearToDateStart)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Builds one chart point per month key not exceeding months, in the dictionary's key order;
    ''' months 3 gives points for 1 to 3, and months 0 gives an empty list.
    ''' </summary>
    Public Function ConvertToChartPoints(entry As Budget12Entry, months As Integer) As List(Of BudgetChartDatapoint)

        Dim res As New List(Of BudgetChartDatapoint)

        For Each idx In entry._budgets.Keys
            If idx <= months Then
                res.Add(New BudgetChartDatapoint(entry, idx))
            End If
        Next

        Return res

    End Function

    ''' <summary>
    ''' Builds a workbook with a single Budget sheet in memory and writes it to fn, replacing any
    ''' existing file there.
    ''' </summary>
    Public Sub WriteToXLSX(fn As String)

        Dim bytesXLSX As Byte()

        Using package = New ExcelPackage()
            ' set some document properties
            package.Workbook.Properties.Author = "BelbeTra"
            package.Workbook.Properties.Title = "Office Open XML"

            'and create worksheet
            Dim sheet As ExcelWorksheet = package.Workbook.Worksheets.Add("Budget")
            sheet.Cells(1, 1).LoadFromText("Budget")

            'put items in spreadsheet

            Dim rs As New List(Of Dictionary(Of String, Object))

            For Each entry In Entries
                rs.Add(entry.ToDictionary)
            Next

            ' Each entry's ToDictionary becomes one record, handed over together with the sheet
            ' and the starting row and column 1, 1.
            XLSWriter.WriteRsToRange(sheet, 1, 1, rs, Nothing)

            bytesXLSX = package.GetAsByteArray()

            ' The bytes are written while the package is still open, since they come from the
            ' package itself.
            System.IO.File.WriteAllBytes(fn, bytesXLSX)
        End Using


    End Sub

    ''' <summary>
    ''' Sets up a five-column console table layout: one left-aligned description column 30 wide and
    ''' four right-aligned amount columns 8 wide with two decimals. Each entry then prints itself in
    ''' list order.
    ''' </summary>
    Public Sub PrintToConsole()

        Dim table = New ConsoleTableBuilder("description", "amount 1", "budget 1", "amount 2", "amount 3")
        table.suppressHeader = True

        table.setColumnSettings("description", 30, ConsoleTableBuilder.ConsoleTextColumnAlignment.left, Nothing)
        table.setColumnSettings("amount 1", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.right, "0.00")
        table.setColumnSettings("budget 1", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.right, "0.00")
        table.setColumnSettings("amount 2", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.right, "0.00")
        table.setColumnSettings("amount 3", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.right, "0.00")


        table.BeginSection()

        For Each entry In Entries
            entry.PrintToConsole()
        Next

    End Sub

End Class

End Namespace
