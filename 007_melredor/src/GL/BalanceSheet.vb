' Builds a balance sheet as of an end date from one account summary run, splitting accounts into
' asset, liability and equity sections and totalling each. Two income statements are also run: one
' for the reporting period, giving profit/loss and transfers, and one ending the day before that
' period, giving retained earnings. These figures are added to owners' equity as calculated rows.
' The constructor does all the work in a fixed order: it gathers the lists, optionally
' reclassifies rows by balance sign, computes the totals, and then flattens the sections into
' UnifiedList for display or console printing.
Imports system.linq
Imports System.ComponentModel
Imports AppCore

Namespace GL
Public Class BalanceSheet

    ''' <summary>
    ''' Passed unchanged to the account summary and both income statements, so a null value is
    ''' handled by those classes.
    ''' </summary>
    Property branchno As Integer?
    Property CurrentAssets As BindingList(Of sGLaccount)
    Property CurrentAssetsTotal As Decimal
    Property LiquidAssets As BindingList(Of sGLaccount)
    Property LiquidAssetsTotal As Decimal
    Property CashAndEquiv As BindingList(Of sGLaccount)
    Property CashAndEquivTotal As Decimal
    Property FixedAssets As BindingList(Of sGLaccount)
    Property FixedAssetsTotal As Decimal
    Property CurrentLiabilities As BindingList(Of sGLaccount)
    Property CurrentLiabilitiesTotal As Decimal
    Property LongTermLiabilities As BindingList(Of sGLaccount)
    Property LongTermLiabilitiesTotal As Decimal
    Property AllLiabilitiesTotal As Decimal
    Property OwnersEquity As BindingList(Of sGLaccount)
    Property OwnersEquityTotal As Decimal
    Property AssetTotal As Decimal
    Property LiabilitiesEquityTotal As Decimal
    Property infoComputedProfitLoss As BindingList(Of sGLaccount)
    Property ComputedProfitLoss As Decimal
    Property ProfitLossTransferTotal As Decimal
    Property infoComputedRetainedEarnings As BindingList(Of sGLaccount)
    Property ComputedRetainedEarnings As Decimal
    ''' <summary>
    ''' Flat display list of section headers, each holding its account entries as children. A
    ''' Nothing element marks a visual break between the asset block and the liability/equity block.
    ''' </summary>
    Property UnifiedList As New List(Of StatementEntry)
    Property Inventory As BindingList(Of sGLaccount)
    Property InventoryTotal As Decimal
    Property RetainedEarnings As BindingList(Of sGLaccount)
    Property RetainedEarningsTotal As Decimal
    Property AccountsReceivable As BindingList(Of sGLaccount)
    Property AccountsReceivableTotal As Decimal
    Property AssetFixedNonCurrent As BindingList(Of sGLaccount)
    Property AssetFixedNonCurrentTotal As Decimal
    Property AccountsPayable As BindingList(Of sGLaccount)
    Property AccountsPayableTotal As Decimal
    Property typeCurrentAssets As BindingList(Of sGLaccount)
    Property typeCurrentAssetsTotal As Decimal
    Property typeOwnersCapital As BindingList(Of sGLaccount)
    Property typeOwnersCapitalTotal As Decimal
    Property typePrefStock As BindingList(Of sGLaccount)
    Property typePrefStockTotal As Decimal
    Property typeAssetIntangible As BindingList(Of sGLaccount)
    Property typeAssetIntangibleTotal As Decimal

    ''' <summary>
    ''' pLevel goes only to the account summary run; both income statements are always built with
    ''' level 1000. When IncomeStatementBegin is omitted, the period starts eleven months before the
    ''' first day of the end date's month.
    ''' </summary>
    Sub New(pEnd As Date, _branchno As Integer?,
            Optional pLevel As Integer = 1000,
            Optional removezero As Boolean = False,
            Optional cache As IDictionary(Of String, Object) = Nothing,
            Optional oddx As MelreDorContext = Nothing,
            Optional pastelcompat As Boolean = False,
            Optional IncomeStatementBegin As Date? = Nothing)

        ' This must be set before the reclassification block below, which reads the property
        ' rather than the parameter.
        PastelCompatible = pastelcompat


        Dim dEnd = pEnd
        Dim pLvl = pLevel
        DateEnd = dEnd
        Me.branchno = _branchno

        Dim stmt As New GL.sGLaccount_Summary
        stmt.branchno = _branchno

        ' Every section list in this constructor comes from this single run through
        ' byTypeSortByName, so all sections share one set of balances up to dEnd.
        stmt.Run(Nothing, dEnd, pLvl, cache, oddx)

        Dim plb As Date
        If IncomeStatementBegin.HasValue Then
            plb = IncomeStatementBegin.Value
        Else
            ' An end date in the middle of a month gives a start on the first of the month eleven
            ' months earlier, which covers twelve calendar months including the month of the end
            ' date.
            plb = Utils.DateFirstDayOfMonth(dEnd).AddMonths(-11)
        End If

        Dim incomestmt As New GL.IncomeStatement(plb, dEnd, Me.branchno, 1000, cache, oddx, Nothing)

        Me.ComputedProfitLoss = incomestmt.NettProfitAfterTax
        Me.ProfitLossTransferTotal = incomestmt.ProfitLossTransferTotal

        ' The second statement ends the day before the period start, so its retained earnings
        ' cover everything before the profit/loss reported above and do not double count it.
        incomestmt = New GL.IncomeStatement(Nothing, plb.AddDays(-1), Me.branchno, 1000, cache, oddx, Nothing)
        Me.ComputedRetainedEarnings = incomestmt.ComputedRetainedEarnings

        Me.LiquidAssets = stmt.byTypeSortByName(Glacctype.AllLiquidAsset)
        ' Negative balances are clipped to zero here but not in the other totals. For example,
        ' rows of 500 and -200 give 500, not 300.
        Me.LiquidAssetsTotal = LiquidAssets.Sum(Function(row) Math.Max(0, row.SumDebitMinCredit))



        Me.CashAndEquiv = stmt.byTypeSortByName(Glacctype.AllCashAndEquiv)
        Me.CashAndEquivTotal = CashAndEquiv.Sum(Function(row) row.SumDebitMinCredit)

        Me.CurrentAssets = stmt.byTypeSortByName(Glacctype.AllCurrentAsset)
        Me.FixedAssets = stmt.byTypeSortByName(Glacctype.AllFixedAsset)
        Me.LongTermLiabilities = stmt.byTypeSortByName(Glacctype.LongTermLiabilities)

        Me.CurrentLiabilities = stmt.byTypeSortByName(Glacctype.AllCurrentLiabilities)

        If PastelCompatible Then

            'current assets with credit balance belong in liabilites
            For Each ccol In CurrentAssets.ToList
                If ccol.SumDebitMinCredit < 0 Then
                    CurrentAssets.Remove(ccol)
                    CurrentLiabilities.Add(ccol)
                End If
            Next

            'fixed assets with credit balance - belong as liabilites
            For Each ccol In FixedAssets.ToList
                If ccol.SumDebitMinCredit < 0 Then
                    FixedAssets.Remove(ccol)
                    LongTermLiabilities.Add(ccol)
                End If
            Next

            'liabilites with debit balance - belong as current asset.
            For Each ccol In CurrentLiabilities.ToList
                If ccol.SumCreditMinDebit < 0 Then
                    CurrentLiabilities.Remove(ccol)
                    CurrentAssets.Add(ccol)
                End If
            Next


        End If

        ' Totals are taken after reclassification, so they reflect the final section membership.
        ' Assets sum debit-minus-credit and liabilities sum credit-minus-debit.
        Me.CurrentAssetsTotal = CurrentAssets.Sum(Function(row) row.SumDebitMinCredit)
        Me.FixedAssetsTotal = FixedAssets.Sum(Function(row) row.SumDebitMinCredit)
        Me.AssetTotal = CurrentAssetsTotal + FixedAssetsTotal

        Me.CurrentLiabilitiesTotal = CurrentLiabilities.Sum(Function(row) row.SumCreditMinDebit)
        Me.LongTermLiabilitiesTotal = LongTermLiabilities.Sum(Function(row) row.SumCreditMinDebit)

        Me.AllLiabilitiesTotal = CurrentLiabilitiesTotal + LongTermLiabilitiesTotal

        ' These per-type totals are read straight from the summary, so the reclassification above
        ' does not affect them.
        Me.typeCurrentLiabilityTotal = stmt.byTypeSortByName({Glacctype.LiabilityCurrent}).Sum(Function(row) row.SumCreditMinDebit)
        Me.typeLiabilityLeases = stmt.byTypeSortByName({Glacctype.LiabilityLeases}).Sum(Function(row) row.SumCreditMinDebit)
        Me.typeLiabilityDividends = stmt.byTypeSortByName({Glacctype.LiabilityDividends}).Sum(Function(row) row.SumCreditMinDebit)
        Me.typeLiabilityNotes = stmt.byTypeSortByName({Glacctype.LiabilityNotes}).Sum(Function(row) row.SumCreditMinDebit)
        Me.typeLiabilityTax = stmt.byTypeSortByName({Glacctype.LiabilityTax}).Sum(Function(row) row.SumCreditMinDebit)

        Me.OwnersEquity = stmt.byTypeSortByName(Glacctype.AllOwnersEquity)


        'Add a row to the BalanceSheet from the profit/loss of the income this period
        Dim cpr As New sGLaccount
        cpr.AccType = Glacctype.CapitalRetainedEarnings
        cpr.Name = "(Calculated) Profit/Loss"
        ' A profit becomes a credit, and a loss becomes a debit of its absolute value. For
        ' example, -250 becomes Debit 250. Zero takes the debit branch with zero amounts.
        If Me.ComputedProfitLoss > 0 Then
            cpr.Credit = Me.ComputedProfitLoss
            cpr.SumCredit = cpr.Credit
        Else
            cpr.Debit = Me.ComputedProfitLoss * -1
            cpr.SumDebit = cpr.Debit
        End If
        ' Adding this row to OwnersEquity is what makes the period's profit/loss part of
        ' OwnersEquityTotal and therefore part of the Balance line.
        Me.OwnersEquity.Add(cpr)

        ' The transfer row is added only when the total is nonzero and follows the same sign rule
        ' as the profit/loss row.
        If Me.ProfitLossTransferTotal <> Decimal.Zero Then
            Using PL As New sGLaccount
                PL.AccType = Glacctype.CapitalRetainedEarnings
                PL.Name = "(Profit/Loss Transfers Total)"
                If Me.ProfitLossTransferTotal > 0 Then
                    PL.Credit = Me.ProfitLossTransferTotal
                    PL.SumCredit = PL.Credit
                Else
                    PL.Debit = Me.ProfitLossTransferTotal * -1
                    PL.SumDebit = PL.Debit
                End If
                Me.OwnersEquity.Add(PL)
            End Using

        End If

        Me.infoComputedProfitLoss = New BindingList(Of sGLaccount)
        ' The same cpr instance is shared with OwnersEquity, so a change to one is seen in both
        ' lists.
        Me.infoComputedProfitLoss.Add(cpr)

        'Also add the retained earnings figure calculated in the income statement object
        Dim rer As New sGLaccount
        rer.AccType = Glacctype.CapitalRetainedEarnings
        rer.Name = "(Calculated) Retained Earnings"
        If Me.ComputedRetainedEarnings > 0 Then
            rer.Credit = Me.ComputedRetainedEarnings
            rer.SumCredit = rer.Credit
        Else
            rer.Debit = Me.ComputedRetainedEarnings * -1
            rer.SumDebit = rer.Debit
        End If
        ' The rer instance ends up in three lists: OwnersEquity, infoComputedRetainedEarnings and
        ' RetainedEarnings.
        Me.OwnersEquity.Add(rer)

        Me.infoComputedRetainedEarnings = New BindingList(Of sGLaccount)
        Me.infoComputedRetainedEarnings.Add(rer)

        ' This total includes the calculated profit/loss, transfer and retained-earnings rows
        ' added above.
        Me.OwnersEquityTotal = Me.OwnersEquity.Sum(Function(row) row.SumCreditMinDebit)

        Me.LiabilitiesEquityTotal = CurrentLiabilitiesTotal + LongTermLiabilitiesTotal + OwnersEquityTotal

        ' This must run after every section total is set, because the section headers copy those
        ' totals when they are created.
        Me.MakeUnifiedList()

        If removezero Then
            ' Filtering applies only to this constructor-built list. PrintToConsoleUnifiedList
            ' rebuilds the list unfiltered.
            Me.UnifiedList = GL.StatementEntry._RemoveZero(Me.UnifiedList)
        End If

        ' Everything from here on is computed after UnifiedList is built, so these lists and
        ' totals never appear in it.
        Me.Inventory = stmt.byTypeSortByName(Glacctype.AllInventory)
        Me.InventoryTotal = Me.Inventory.Sum(Function(row) row.SumDebitMinCredit)

        Me.RetainedEarnings = stmt.byTypeSortByName(Glacctype.CapitalRetainedEarnings)
        ' Retained earnings accounts from the summary are combined with the calculated pre-period
        ' figure. The calculated profit/loss row is not added here.
        Me.RetainedEarnings.Add(rer)

        Me.RetainedEarningsTotal = RetainedEarnings.Sum(Function(row) row.SumCreditMinDebit)

        Me.AccountsReceivable = stmt.byTypeSortByName(Glacctype.AssetAccountsReceivable)
        Me.AccountsReceivableTotal = AccountsReceivable.Sum(Function(row) row.SumDebitMinCredit)

        Me.AssetFixedNonCurrent = stmt.byTypeSortByName(Glacctype.AssetFixed)
        Me.AssetFixedNonCurrentTotal = AssetFixedNonCurrent.Sum(Function(row) row.SumDebitMinCredit)
        Me.AccountsPayable = stmt.byTypeSortByName(Glacctype.LiabilityAccountsPayable)
        Me.AccountsPayableTotal = AccountsPayable.Sum(Function(row) row.SumCreditMinDebit)

        Me.typeCurrentAssets = stmt.byTypeSortByName(Glacctype.AssetCurrent)
        Me.typeCurrentAssetsTotal = typeCurrentAssets.Sum(Function(row) row.SumDebitMinCredit)

        Me.typeOwnersCapital = stmt.byTypeSortByName(Glacctype.CapitalEquity)
        Me.typeOwnersCapitalTotal = typeOwnersCapital.Sum(Function(row) row.SumCreditMinDebit)

        Me.typePrefStock = stmt.byTypeSortByName(Glacctype.CapitalPreferredStock)
        Me.typePrefStockTotal = typePrefStock.Sum(Function(row) row.SumCreditMinDebit)

        Me.typeAssetIntangible = stmt.byTypeSortByName(Glacctype.AssetIntangible)
        Me.typeAssetIntangibleTotal = typeAssetIntangible.Sum(Function(row) row.SumDebitMinCredit)

    End Sub


    ''' <summary>
    ''' The function recurses through row.Children, so the entry tree has the same shape as the
    ''' account tree. Amounts use DebitMinCredit or CreditMinDebit, not the Sum* values that the
    ''' section totals use.
    ''' </summary>
    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount, DebitMinCredit As Boolean) As StatementEntry

        Dim se As New StatementEntry With {
            .Name = row.Name,
            .AcctypeCode = row.AccTypeCode
        }
        If DebitMinCredit Then
            se.Amount_1 = row.DebitMinCredit
        Else
            se.Amount_1 = row.CreditMinDebit
        End If


        Dim sechild As StatementEntry
        For Each childrow In row.Children
            sechild = _makeStatementEntryFromsGLaccount(sectionName, childrow, DebitMinCredit)
            se.Children.Add(sechild)
        Next

        Return se

    End Function

    ''' <summary>
    ''' The header amount is the total passed in, not a sum of the children. Besides returning the
    ''' header, the function appends it to UnifiedList as a side effect.
    ''' </summary>
    Private Function _makeSection(sectionName As String, thelist As BindingList(Of sGLaccount), total As Decimal, DebitMinCredit As Boolean) As StatementEntry
        Dim sectionHeader As New StatementEntry With {
        .IsSectionHeader = True,
        .Name = sectionName,
        .Amount_1 = total
        }

        ' A Nothing list produces a header-only entry, which is how the total and balance lines
        ' are made.
        If thelist Is Nothing Then

        Else
            Dim child_se As StatementEntry
            For Each row In thelist
                child_se = _makeStatementEntryFromsGLaccount(sectionName, row, DebitMinCredit)
                sectionHeader.Children.Add(child_se)
            Next

        End If

        UnifiedList.Add(sectionHeader)

        Return sectionHeader

    End Function

    ''' <summary>
    ''' Set by MakeUnifiedList to the owners' equity header, so each rebuild replaces it.
    ''' </summary>
    Property seOwnersEquity As StatementEntry

    Private Sub MakeUnifiedList()

        ' The list is cleared first so that calling this from both the constructor and
        ' PrintToConsoleUnifiedList does not duplicate sections.
        UnifiedList.Clear()

        _makeSection("Current Assets", Me.CurrentAssets, Me.CurrentAssetsTotal, True)
        _makeSection("Fixed Assets", Me.FixedAssets, Me.FixedAssetsTotal, True)
        _makeSection("Total Assets", Nothing, Me.AssetTotal, True)

        'AssetsTotal - Liabilites/Equity = Balance Left
        UnifiedList.Add(Nothing)

        _makeSection("Current Liabilities", Me.CurrentLiabilities, Me.CurrentLiabilitiesTotal, False)
        _makeSection("Long-Term Liabilities", Me.LongTermLiabilities, Me.LongTermLiabilitiesTotal, False)
        Me.seOwnersEquity = _makeSection("Owners Equity", Me.OwnersEquity, Me.OwnersEquityTotal, False)
        _makeSection("Total Liabilites/Equity", Nothing, Me.LiabilitiesEquityTotal, True)
        ' The balance is zero when the sheet balances. For example, assets of 1000 against
        ' liabilities plus equity of 1000 gives 0.
        _makeSection("Balance", Nothing, Me.AssetTotal - Me.LiabilitiesEquityTotal, True)

    End Sub

    ''' <summary>
    ''' The list is rebuilt before printing, so the output ignores any removezero filtering done in
    ''' the constructor.
    ''' </summary>
    Sub PrintToConsoleUnifiedList()
        Me.MakeUnifiedList()

        Dim cons As New ConsoleTableBuilder({"description", "amount"})
        cons.suppressHeader = True
        cons.setColumnSettings("description", 50, ConsoleTableBuilder.ConsoleTextColumnAlignment.Left, Nothing)
        cons.setColumnSettings("amount", 10, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")

        cons.BeginSection()

        For Each le In Me.UnifiedList

            ' A Nothing entry is the separator added in MakeUnifiedList, and it prints as a blank
            ' line.
            If le Is Nothing Then
                cons.Write()

                Continue For
            End If

            ' A header closes the previous indented section, prints its name and total, and then
            ' opens a new one for its children.
            If le.IsSectionHeader Then
                cons.EndSection()
                cons.Heading(le.Name, le.Amount_1)
                cons.BeginSection()
            Else
                cons.Write(le.Name, le.Amount_1)
            End If
            ' Only two levels below each list entry are printed. Deeper children in the entry tree
            ' are not shown.
            For Each ChildRow In le.Children
                cons.BeginSection()
                cons.Write(ChildRow.Name, ChildRow.Amount_1)
                For Each ChildRow2 In ChildRow.Children
                    cons.BeginSection()
                    cons.Write(ChildRow2.Name, ChildRow2.Amount_1)
                    cons.EndSection()
                Next
                cons.EndSection()
            Next
        Next

    End Sub

    ''' <summary>
    ''' Filled by the constructor from single-type queries on the summary, independent of the
    ''' section lists.
    ''' </summary>
    Property typeCurrentLiabilityTotal As Decimal
    Property typeLiabilityLeases As Decimal
    Property typeLiabilityDividends As Decimal
    Property typeLiabilityNotes As Decimal
    Property typeLiabilityTax As Decimal

    Property DateEnd As Date

    ''' <summary>
    ''' Overwritten by the constructor from its pastelcompat argument, so the default here only
    ''' applies before construction finishes.
    ''' </summary>
    Property PastelCompatible As Boolean = False

End Class
End Namespace
