Namespace GL
Public Class AccountingMeasures2
    Public inc As IncomeStatement
    Public bs As BalanceSheet
    Public bsBefore As BalanceSheet

    ''' <summary>
    ''' Nothing is checked here. Every ratio reads inc or bs, and the averaged ratios also read
    ''' bsBefore.
    ''' </summary>
    Sub New(_inc As IncomeStatement, Optional _bs As BalanceSheet = Nothing, Optional _bsb As BalanceSheet = Nothing)
        inc = _inc
        bs = _bs
        bsBefore = _bsb
    End Sub

    Sub PrintBSToConsole()
        bs.PrintToConsoleUnifiedList()
    End Sub

    'Totals
    Public Function Revenue() As Decimal
        Return inc.AllIncomeTotal
    End Function

    Public Function GetCustomerCount(ddx As MelreDorContext) As Integer
        ' Both date bounds are inclusive. The dates are passed as parameters rather than joined
        ' into the SQL text. A customer with several invoices in the period counts once.
        Return ddx.getSQLvalueInt("select count(distinct custno) from inv_invoice where invoicedate >= @sdate AND invoicedate <= @edate", New With {
            .sdate = inc.DateStart,
            .edate = inc.DateEnd}).GetValueOrDefault()
    End Function

    Public Function AverageRevenuePerCustomer(ddx As MelreDorContext) As Decimal
        Dim custcount As Integer = GetCustomerCount(ddx)
        If custcount = 0 Then
            Return 0
        Else
            ' Rounds to a whole amount. For example, revenue of 10,000 over 3 customers gives
            ' 3,333. No customers returns 0 instead of dividing by zero.
            Return Math.Round(Revenue() / custcount)
        End If
    End Function

    Public Function AverageRevenuePerCustomerPerMonth(ddx As MelreDorContext) As Decimal
        Dim arevperc As Decimal = AverageRevenuePerCustomer(ddx)
        Dim managedateDiff As TimeSpan = inc.DateEnd - inc.DateStart
        ' TimeSpan.Days keeps only whole days and drops any part day.
        Dim daycount As Integer = managedateDiff.Days
        ' The span is turned into months at 30.5 days each. A 365-day span gives about 11.97
        ' months, so 1,200 per customer becomes 100 per month. Spans shorter than one whole day
        ' give 0 months and return 0.
        Dim monthcount As Double = daycount / 30.5
        If monthcount = 0 Then
            Return 0
        Else
            Return Math.Round(arevperc / monthcount)
        End If
    End Function

    '******************************************************************************************************************ANALYSIS START
    'LEVERAGE RATIOS
    Public Function CalcQuickRatio() As Decimal
        'QUICK RATIO: Liquid Assets Total / Current Liabilities Total
        Dim quickratio As Decimal = 0
        If bs.CurrentLiabilitiesTotal <> 0 Then
            quickratio = bs.LiquidAssetsTotal / bs.CurrentLiabilitiesTotal
        End If
        ' Math.Round on a Decimal rounds halves to the even digit, so 2.345 becomes 2.34. The
        ' ratios in this class round the same way.
        quickratio = Math.Round(quickratio, 2)
        Return quickratio
    End Function

    Public ReadOnly Property QuickRatio As Decimal
        Get
            ' Recalculated from the balance sheet on every read; nothing is cached.
            Return CalcQuickRatio()
        End Get
    End Property

    Public Function CalcDebtEquityRatio() As Decimal
        'DEBT-Equity Ratio: All Liabilities Total / Owners Equity Total
        Dim der As Decimal = 0
        If bs.OwnersEquityTotal <> 0 Then
            der = bs.AllLiabilitiesTotal / bs.OwnersEquityTotal
        End If
        der = Math.Round(der, 2)
        Return der
    End Function
    Public ReadOnly Property DebtEquityRatio As Decimal
        Get
            Return CalcDebtEquityRatio()
        End Get
    End Property

    Public ReadOnly Property DebtRatio As Decimal
        Get
            'Debt ratio (indicator of Liquidity and Leverage)
            'DEBT RATIO: All Liabilities Total / Asset Total
            Dim debtRatioValue As Decimal = 0
            If bs.AssetTotal <> 0 Then
                debtRatioValue = bs.AllLiabilitiesTotal / bs.AssetTotal
            End If
            debtRatioValue = Math.Round(debtRatioValue, 2)
            Return debtRatioValue
        End Get
    End Property

    Public Function LongTermDebtToEquity() As Decimal
        'LONG TERM DEBT TO EQUITY: LongTermLiabilities Total / OwnersEquity Total
        Dim ltdetot As Decimal = 0
        If bs.OwnersEquityTotal <> 0 Then
            ltdetot = bs.LongTermLiabilitiesTotal / bs.OwnersEquityTotal
        End If
        ltdetot = Math.Round(ltdetot, 2)
        Return ltdetot
    End Function

    Public Function LongTermDebtToCapitalization() As Decimal
        'LONG TERM DEBT TO CAPITALIZATION: LongTermLiabilities Total / (LongTerm Liab + Equity)
        Dim ltdctot As Decimal = 0
        ' The guard tests the same sum that is used as the divisor below.
        If bs.LongTermLiabilitiesTotal + bs.OwnersEquityTotal <> 0 Then
            ltdctot = bs.LongTermLiabilitiesTotal / (bs.LongTermLiabilitiesTotal + bs.OwnersEquityTotal)
        End If
        ltdctot = Math.Round(ltdctot, 2)
        Return ltdctot
    End Function

    Public Function FixedAssetsToNetWorth() As Decimal
        'FIXED ASSETS TO NET WORTH: (FixedAssets Total / OwnersEquity Total) 100%
        Dim FATNW As Decimal = 0
        If bs.OwnersEquityTotal <> 0 Then
            FATNW = bs.FixedAssetsTotal / bs.OwnersEquityTotal
        End If
        ' Scales the ratio to a percentage. Fixed assets of 60,000 against equity of 120,000 give
        ' 50.00.
        FATNW = Math.Round(FATNW * 100, 2)
        Return FATNW
    End Function

    Public Function FixedAssetTurnover() As Decimal
        'FIXED ASSET TURNOVER: (Net Sales + Operation Income) / fixed Assets (total net of accumulated depreciation)
        'TOOLTIP:Indicates the effectiveness of the company's use of its production facilities to generate revenue
        Dim FAT As Decimal = 0
        If bs.AssetFixedNonCurrentTotal <> 0 Then
            ' Unlike CurrentAssetTurnover, this divides by closing non-current assets rather than
            ' an average.
            FAT = SalesPlusOperatingIncome / bs.AssetFixedNonCurrentTotal
        End If
        FAT = Math.Round(FAT, 2)
        Return FAT
    End Function

    Public Function CurrentAssetsAvg() As Decimal
        Dim assetCurrentAverage As Decimal = 0
        ' Averages the closing and previous balance sheets. This method and the other averages
        ' need bsBefore to be set, or they fail when they read it.
        assetCurrentAverage = (bs.CurrentAssetsTotal + bsBefore.CurrentAssetsTotal) / 2
        assetCurrentAverage = Math.Round(assetCurrentAverage, 2)
        Return assetCurrentAverage
    End Function

    Public Function CurrentAssetTurnover() As Decimal
        'CURRENT ASSET TURNOVER: (Net Sales + Operating Income) / Current Assets Average
        Dim CAT As Decimal = 0
        If CurrentAssetsAvg() <> 0 Then
            CAT = SalesPlusOperatingIncome() / CurrentAssetsAvg()
        End If
        CAT = Math.Round(CAT, 2)
        Return CAT
    End Function

    Public Function TotalAssetTurnover() As Decimal
        'TOTAL ASSET TURNOVER: (Net Sales + Operating Income) / Asset Total
        'TOOLTIP: Indicates how effectively an organisation is utilising its assets to generate revenue
        Dim ATT As Decimal = 0
        If bs.AssetTotal <> 0 Then
            ' Uses closing total assets only.
            ATT = SalesPlusOperatingIncome() / bs.AssetTotal
        End If
        ATT = Math.Round(ATT, 2)
        Return ATT
    End Function

    Public Function CapitalTurnover() As Decimal
        'CAPITAL TURNOVER: (Net Sales + Operating Income) / Owners Equity Total
        'TOOLTIP: Measures efficiency in the employment of capital to generate sales
        Dim capt As Decimal = 0
        If bs.OwnersEquityTotal <> 0 Then
            capt = SalesPlusOperatingIncome() / bs.OwnersEquityTotal
        End If
        capt = Math.Round(capt, 2)
        Return capt
    End Function

    Public Function CurrentLiabilityRatio() As Decimal
        'Current liability ratio is the total amount of current liabilities divided by total liabilities
        'The smaller the ratio, the better the financial condition of the business.
        Dim curliabrat As Decimal = 0
        If bs.AllLiabilitiesTotal <> 0 Then
            curliabrat = bs.CurrentLiabilitiesTotal / bs.AllLiabilitiesTotal
        End If
        curliabrat = Math.Round(curliabrat, 2)
        Return curliabrat
    End Function

    Public Function WorkingCapital() As Decimal
        'WORKING CAPITAL: Current Assets Total - Current Liabilities Total
        Dim wc As Decimal = 0
        wc = bs.CurrentAssetsTotal - bs.CurrentLiabilitiesTotal
        wc = Math.Round(wc, 2)
        Return wc
    End Function

    Public Function WorkingCapitalPrev() As Decimal
        'Working Capital (Previous Year):  Current Assets Total - Current Liabilities Total
        Dim wcPrev As Decimal = 0
        wcPrev = bsBefore.CurrentAssetsTotal - bsBefore.CurrentLiabilitiesTotal
        wcPrev = Math.Round(wcPrev, 2)
        Return wcPrev
    End Function

    Public Function WorkingCapitalAvg() As Decimal
        'WORKING CAPITAL (Average): (W.C + W.C.P) / 2
        Dim wca As Decimal = 0
        wca = (WorkingCapital() + WorkingCapitalPrev()) / 2
        wca = Math.Round(wca, 2)
        Return wca
    End Function

    Public Function SalesPlusOperatingIncome() As Decimal
        'NEED THIS FREQUENTLY ENOUGH FOR A FUNCTION
        Return inc.AllSalesTotal + inc.OperatingIncomeTotal 'NET SALES + OPERATING INCOME
    End Function

    ''' <summary>
    ''' A zero working capital returns 0. WorkingCapital is evaluated twice.
    ''' </summary>
    Public Function InventoryToWorkingCapitalRatio() As Decimal
        'INVENTORY TO WORKING CAPITAL RATIO: TotalInventory / Working Capital
        'TOOLTIP: Inventories are removed from current assets because they are not considered as "liquid" as other assets.
        'This is mainly because there are usually more steps to convert inventories into cash,
        'in comparison to other assets like receivables.
        Dim IWCR As Decimal = 0
        If WorkingCapital() <> 0 Then
            IWCR = bs.InventoryTotal / WorkingCapital()
        End If
        IWCR = Math.Round(IWCR, 2)
        Return IWCR
    End Function

    Public Function NetSalesToWorkingCapital_CapitalTurnover() As Decimal
        'Net Sales to Working Capital/Capital Turnover*
        'VALUE = NetSales + OperatingIncome / AverageWorkingCapital
        Dim NSTWC_CT As Decimal = 0
        If WorkingCapitalAvg() <> 0 Then
            ' Divides by the working capital averaged across both balance sheets, not by the
            ' closing working capital alone.
            NSTWC_CT = SalesPlusOperatingIncome() / WorkingCapitalAvg()
        End If
        NSTWC_CT = Math.Round(NSTWC_CT, 2)
        Return NSTWC_CT
    End Function

    Public Function BreakEven() As Decimal
        Dim BE As Decimal = 0
        ' GrossProfitMargin is a percentage, so dividing fixed costs by it and multiplying by 100
        ' divides by the margin as a fraction. With fixed costs of 50,000 and a margin of 25.00,
        ' break-even sales come to 200,000. A zero margin leaves break-even at 0 instead of
        ' dividing by zero.
        If GrossProfitMargin / 100 <> 0 Then
            ' Both expense totals are negated so that fixed costs add up to a positive amount when
            ' those totals are held as negatives.
            Dim totalfixedcosts As Decimal = inc.typeExpensesFixedTotal * -1 + (inc.NonOperatingExpenseTotal * -1)
            BE = (totalfixedcosts / GrossProfitMargin) * 100
        End If
        BE = Math.Round(BE, 2)
        Return BE
    End Function

    Public Function AvgAccountsReceivable() As Decimal
        ' This is a plain two-point average, and it is not rounded. For example, 30,000 and 50,000
        ' give 40,000.
        Return (bs.AccountsReceivableTotal + bsBefore.AccountsReceivableTotal) / 2
    End Function

    Public Function AccountsReceivablesTurnoverRatio() As Decimal
        Dim ARTR As Decimal = 0
        'To calculate average accounts receivable, combine the value of accounts receivable at the beginning of a period (say, a quarter) 
        'and the value at the end of a period, then divide by two to create an average.
        'The accounts receivable turnover ratio can be calculated by dividing net sales by average accounts receivable. 
        'In other words, this ratio compares a company's revenue to the outstanding amount of credit it has extended to customers.
        'ACCOUNTS RECEIVABLES TURNOVER RATIO = Revenue / AVERAGE ACCOUNTS RECEIVABLES
        Dim averageAR As Decimal = AvgAccountsReceivable()
        If averageAR <> 0 Then
            ' The numerator is sales plus operating income, the same figure the other turnover
            ' ratios use.
            ARTR = SalesPlusOperatingIncome() / averageAR
        End If
        ARTR = Math.Round(ARTR, 2)
        Return ARTR
    End Function

    Public Function DaysSalesOutstanding_DSO() As Decimal
        'The average time required to collect accounts receivable is represented by the following equation:
        'Average Collection Period (Days Sales Outstanding)  = Number of Days Used (365) / Receivable Turnover Ratio
        Dim DSO As Decimal = 0
        If AccountsReceivablesTurnoverRatio() <> 0 Then
            ' The turnover ratio is already rounded to 2 places before it is divided into 365. A
            ' ratio of 7.30 gives 50.00 days. The ratio is recalculated on each call.
            DSO = 365 / AccountsReceivablesTurnoverRatio()
        End If
        DSO = Math.Round(DSO, 2)
        Return DSO
    End Function

    Public Function AvgAccountsPayable() As Decimal
        Return (bs.AccountsPayableTotal + bsBefore.AccountsPayableTotal) / 2
    End Function

    Public Function DaysPayableOutstanding_DPO() As Decimal
        Dim DPO As Decimal = 0
        'DAYS PAYABLE OUTSTANDING = 365 / ((MOD)INC.ALLCOSTOFSALESTOTAL / AVERAGE ACCOUNTS PAYABLE)
        Dim salesOutstanding As Decimal = 0
        Dim averageAP As Decimal = AvgAccountsPayable()
        If averageAP <> 0 Then
            ' Cost of sales is negated to a positive amount before it is divided by average
            ' payables. For example, cost of sales -120,000 and average payables 20,000 give a
            ' turnover of 6 and a DPO of 60.83 days. A zero average or a zero turnover leaves DPO
            ' at 0.
            salesOutstanding = (inc.AllCostOfSalesTotal * -1) / averageAP
        End If
        If salesOutstanding <> 0 Then
            DPO = 365 / salesOutstanding
        End If
        DPO = Math.Round(DPO, 2)
        Return DPO
    End Function

    Public Function AvgInventory() As Decimal
        Return (bs.InventoryTotal + bsBefore.InventoryTotal) / 2
    End Function

    Public Function DaysInventoryOutstanding_DIO() As Decimal
        Dim DIO As Decimal = 0
        'DAYS INVENTORY OUTSTANDING = 365 / ((MOD)inc.AllCostOfSalesTotal / AVERAGE INVENTORY)
        Dim OpOutstanding As Decimal = 0
        Dim averageInv As Decimal = AvgInventory()
        If averageInv <> 0 Then
            ' Uses the same sign handling as DPO. For example, cost of sales -120,000 over an
            ' average inventory of 30,000 is 4 turns, which is 91.25 days.
            OpOutstanding = (inc.AllCostOfSalesTotal * -1) / averageInv
        End If
        If OpOutstanding <> 0 Then
            DIO = 365 / OpOutstanding
        End If
        DIO = Math.Round(DIO, 2)
        Return DIO
    End Function

    Public Function CashConversionCycle() As Decimal
        'CASH CONVERSION CYCLE: Day Sales Outstanding + Days Inventory Outstanding − Days Payable Outstanding
        Dim CCC As Decimal = 0
        ' Each part is rounded on its own before they are combined. Any part whose denominator is
        ' zero adds 0 rather than failing.
        CCC = DaysSalesOutstanding_DSO() + DaysInventoryOutstanding_DIO() - DaysPayableOutstanding_DPO()
        CCC = Math.Round(CCC, 2)
        Return CCC
    End Function

    Public Function MarginOfSafety() As Decimal
        'MARGIN OF SAFETY: (Actual sales - Break-even Point) / actual sales
        'PURPOSE: A company can use the break even point > to back into how much room for error it has in its sales estimates. 
        'If the margin of safety is too low, the company is at high risk, if sales estimates are not achieved, 
        'since a break even point is just at that point that a business does not earn a 
        'profit or generate a loss. There must be a reasonable margin of safety before the break even point, 
        'so that a decent profit is generated, which then offsets any possibility of a loss.
        Dim MOS As Decimal = 0
        If inc.AllSalesTotal * 100 <> 0 Then
            ' The result is a percentage. Sales of 250,000 against a break-even of 200,000 give
            ' 20.00. The guard above is true exactly when sales are non-zero. Calls BreakEven,
            ' which in turn reads GrossProfitMargin.
            MOS = ((inc.AllSalesTotal - BreakEven()) / inc.AllSalesTotal) * 100
        End If
        MOS = Math.Round(MOS, 2)
        Return MOS
    End Function

    Public ReadOnly Property NonCurrentAssetsToNetWorth As Decimal
        Get
            Dim NCATNW As Decimal = 0
            If bs.OwnersEquityTotal <> 0 Then
                NCATNW = bs.AssetFixedNonCurrentTotal / bs.OwnersEquityTotal
            End If
            NCATNW = Math.Round(NCATNW, 2)
            Return NCATNW
        End Get
    End Property

    Public ReadOnly Property CashRatio As Decimal
        Get
            'CASH RATIO: Cash / Current Liabilities: (Asset CASH Total) / (Liability CURRENT Total)
            Dim cshrat As Decimal = 0
            If bs.CurrentLiabilitiesTotal <> 0 Then
                cshrat = bs.CashAndEquivTotal / bs.CurrentLiabilitiesTotal
            End If
            cshrat = Math.Round(cshrat, 2)
            Return cshrat
        End Get
    End Property

    Public Function GMROI() As Decimal
        'Gross Margin Return on Inventory Investment
        'FORMULA: (Gross Income / Inventory) x 100   
        Dim grossinc As Decimal = inc.GrossProfit()
        Dim inv As Decimal = bs.InventoryTotal
        ' Zero inventory returns 0 and skips the division. Gross profit is measured against
        ' closing inventory only, and the result is a percentage.
        If inv = 0 Then
            Return 0
        End If
        Dim gmroiValue As Decimal = ((grossinc / inv) * 100)
        gmroiValue = Math.Round(gmroiValue, 2)
        Return gmroiValue
    End Function

    Public Function ReturnOnOwnersEquity() As Decimal
        'Return on Owners Equity
        'FORMULA: (Net Profit After Tax / Owners Equity) x 100
        Dim nett As Decimal = inc.NettProfitAfterTax
        Dim oe As Decimal = bs.OwnersEquityTotal
        Dim roe As Decimal
        ' Zero profit or zero equity both give a return of 0. The ratio is then turned into a
        ' percentage with two decimals.
        If nett = 0 Then
            roe = 0
        ElseIf oe = 0 Then
            roe = 0
        Else
            roe = nett / oe
        End If
        roe = Math.Round(roe * 100, 2)
        Return roe
    End Function

    Public Function ReturnOnCapitalEmployed() As Decimal
        'Return on Capital Employed
        'FORMULA: (EBIT / (Owners Equity + Long Term Liabilties)) x 100
        '*TOOLTIP: Gains that might otherwise have been earned from other assets are called opportunity costs.
        '*TOOLTIP: Capital employed is defined as total assets minus current liabilities or the sum of shareholders funds and non-current liabilities.
        Dim roc As Decimal
        ' When the denominator is zero, roc keeps its default of 0, so the result is 0.
        If bs.OwnersEquityTotal + bs.LongTermLiabilitiesTotal <> 0 Then
            roc = EBIT() / (bs.OwnersEquityTotal + bs.LongTermLiabilitiesTotal)
        End If
        ' Scales the ratio to a percentage. EBIT of 30,000 over capital of 200,000 gives 15.00.
        roc = Math.Round(roc * 100, 2)
        Return roc
    End Function

    Public Function fAltmanZScore() As Decimal
        'The Altman Z-score is a multivariate formula for measuring the financial health of a company and predicting the probability of bankruptcy.
        ' The Altman Z-score uses values from the five ratios from a company's financial statements and then combines them linearly into one score
        'Altman Z-Score formula as calculated here:
        '    Z = 1.2 * ((AssetTotal - AllLiabilitiesTotal) / AssetTotal) +
        '    1.4 * (RetainedEarnings / AssetTotal) +
        '    3.3 * (EBIT / AssetTotal) +
        '    0.6 * (EquityTotal / AllLiabilitiesTotal) +
        '    1.0 * (GrossProfit / AssetTotal)
        'references: 
        'https://www.biz-finance-forum.com/forums/mastering-finance/value-accretion/formulas-ratios/72-altman-z-score-formula.html
        If bs.AssetTotal = 0 Then
            Return 0
        End If
        If bs.AllLiabilitiesTotal = 0 Then
            Return 0
        End If
        'in Americas linear regression model, Z = goes over 2.99 then the model suggests safe zone. If Z is between 1.80 and 2.99 then
        'Alman suggests gray area zone. If Z goes below 1.8 then company is in distress.
        Dim resbas As Decimal = bs.AssetTotal - bs.AllLiabilitiesTotal
        Dim textractbas As Decimal = resbas / bs.AssetTotal
        Dim textractprecross As Decimal = textractbas
        ' Each weighted term is a Double while the ratios are Decimal. The terms are added and
        ' then converted back to Decimal before rounding, so tiny binary differences can appear
        ' before the round to 2 places.
        Dim textract As Double = 1.2 * textractprecross 'net assets to total assets
        Dim retained As Decimal = bs.RetainedEarningsTotal / bs.AssetTotal
        Dim tretained As Double = 1.4 * retained 'retained earnings to total assets
        Dim ebita As Decimal = EBIT()
        Dim eab As Decimal = ebita / bs.AssetTotal
        Dim teab As Double = 3.3 * eab 'earnings to total assets
        Dim equityab As Decimal = bs.OwnersEquityTotal / bs.AllLiabilitiesTotal
        Dim tequityeb As Double = 0.6 * equityab 'equity to debt
        Dim salesop As Decimal = inc.GrossProfit
        Dim salesRT As Decimal = salesop / bs.AssetTotal
        ' The fifth term uses gross profit, with a weight of 1.
        Dim tsales As Decimal = 1 * salesRT 'gross profit to total assets
        Dim az As Decimal = textract + tretained + teab + tequityeb + tsales
        az = Math.Round(az, 2)
        Return az
    End Function

    ''' <summary>
    ''' Each read recomputes the score from the current statements.
    ''' </summary>
    Public ReadOnly Property AltmanZScore As Decimal
        Get
            Return fAltmanZScore()
        End Get
    End Property
    '******************************************************************************************************************ANALYSIS END

    Public Function NetOperatingProfitPerc() As Decimal
        'NET OPERATING PROFIT PERCENTAGE: = NET OPERATING PROFIT / Sales and Operating income
        Dim okPercent As Decimal = 0
        ' The * 100 does not change the test, which is true exactly when sales plus operating
        ' income is non-zero.
        If SalesPlusOperatingIncome() * 100 <> 0 Then
            okPercent = (inc.NettOperatingProfit / SalesPlusOperatingIncome()) * 100
        End If
        okPercent = Math.Round(okPercent, 2)
        Return okPercent
    End Function

    Public Function InterestCoverageRatio_ICR() As Decimal
        Dim ICR As Decimal = 0
        ' No interest expense returns a fixed coverage of 100 instead of dividing by zero.
        If inc.typeExpenseInterestTotal * -1 = 0 Then
            ICR = 100
        Else
            ' Interest is negated to a positive amount and added back to profit before tax. For
            ' example, profit 40,000 and interest -10,000 give (40,000 + 10,000) / 10,000 = 5.
            ICR = (inc.NBPT_NettProfitBeforeTax + (inc.typeExpenseInterestTotal * -1)) / (inc.typeExpenseInterestTotal * -1)
        End If
        ICR = Math.Round(ICR, 2)
        Return ICR
    End Function

    Public ReadOnly Property NettProfitMargin As Decimal
        Get
            Dim NPM_percent As Decimal = 0
            If inc.AllIncomeTotal <> 0 Then
                NPM_percent = (inc.NBPT_NettProfitBeforeTax / inc.AllIncomeTotal) * 100
            End If
            NPM_percent = Math.Round(NPM_percent, 2)
            Return NPM_percent
        End Get
    End Property

    Public ReadOnly Property GrossProfit As Decimal
        Get
            'GROSS PROFIT: TotalSales - CostOfGoodsSold (NO PERCENT)
            'GROSS PROFIT %: GrossProfit / TotalSales (PERCENT)
            Dim grossp As Decimal = inc.GrossProfit() 'TotalSales - CostOfGoodsSold
            grossp = Math.Round(grossp, 2)
            Return grossp
        End Get
    End Property

    Public ReadOnly Property GrossProfitMargin As Decimal
        Get
            'GROSS PROFIT %: GrossProfit / TotalSales (PERCENT)
            Dim grossperc As Decimal = 0
            If inc.AllSalesTotal <> 0 Then
                grossperc = (inc.GrossProfit() / inc.AllSalesTotal) * 100 'NOTES: GROSS PROFIT / TOTAL SALES
            Else
                grossperc = 0
            End If
            grossperc = Math.Round(grossperc, 2)
            Return grossperc
        End Get
    End Property

    Public ReadOnly Property GrossOperatingProfitMargin As Decimal
        Get
            Dim grossoperatingp As Decimal = 0
            If inc.AllSalesTotal <> 0 Then
                grossoperatingp = ((inc.GrossProfit() + inc.OperatingIncomeTotal + inc.OperatingExpenseTotal) / SalesPlusOperatingIncome()) * 100
            Else
                grossoperatingp = 0
            End If
            grossoperatingp = Math.Round(grossoperatingp, 2)
            Return grossoperatingp
        End Get
    End Property

    Public ReadOnly Property NBPT_Margin As Decimal
        Get
            'NET PROFIT BEFORE PROFIT AND TAX (NBPT) PERCENT: NBPT / Total Incomes (PERCENT)
            Dim nbptMarginValue As Decimal = 0
            'PERC = ((INCOME + SPECIALITEMS + NONOPERATINGINCOME) + (EXPENSES + COSTOFSALES + NONOPERATINGEXPENSE)) / INCOME + SPECIALITEMS + NONOPERATINGINCOME
            If inc.AllSalesTotal <> 0 Then
                nbptMarginValue = ((inc.NBPT_NettProfitBeforeTax) / inc.AllIncomeTotal) * 100 'NET PROFIT BEFORE PROFIT AND TAX / ALL INCOMES
            Else
                nbptMarginValue = 0
            End If
            nbptMarginValue = Math.Round(nbptMarginValue, 2)
            Return nbptMarginValue
        End Get
    End Property

    Public ReadOnly Property CurrentRatio As Decimal
        Get
            Dim currentRatioValue As Decimal = 0
            If bs.CurrentLiabilitiesTotal <> 0 Then
                currentRatioValue = bs.CurrentAssetsTotal / bs.CurrentLiabilitiesTotal
            Else
                currentRatioValue = 0
            End If
            currentRatioValue = Math.Round(currentRatioValue, 2)
            Return currentRatioValue
        End Get
    End Property

    Public ReadOnly Property ReturnOnAssets As Decimal
        Get
            'RETURN ON ASSETS: NettProfitAfterTax / AssetTotal (PERCENT)
            Dim roa As Decimal = 0
            If bs.AssetTotal <> 0 Then
                roa = (inc.NettProfitAfterTax / bs.AssetTotal) * 100
            Else
                roa = 0
            End If
            roa = Math.Round(roa, 2)
            Return roa
        End Get
    End Property

    Public Function EBITDA() As Decimal
        'EBITDA: EarningsBeforeInterestTaxDepreciationAmortization
        'Formula: 
        '*CALCULATION: EBIT + DEPRECIATION + AMORTIZZATION
        'OR
        '*CALCULATION: NET INCOME + INTEREST + TAXES + DEPRECIATION + AMORTIZATION (remaining based on required)
        'Refer to following sites for more info:
        'https://en.wikipedia.org/wiki/EBITDA
        'http://www.investopedia.com/terms/e/ebitda.asp
        Return inc.EBITDA_EarningsBeforeInterestTaxDepreciationAmortization
    End Function

    Public Function EBIT() As Decimal
        'EBIT = NET PROFIT BEFORE TAX AND INTEREST
        Return inc.EBIT_NettProfitBeforeTaxAndInterest
    End Function

    Public Function EBITDA_margin() As Decimal
        'EBITDA MARGIN = EarningsBeforeInterestTaxDepreciationAmortization / Total Incomes (PERCENT)
        Dim ebitdamargin As Decimal = 0
        If inc.AllSalesTotal <> 0 Then
            ebitdamargin = (inc.EBITDA_EarningsBeforeInterestTaxDepreciationAmortization / inc.AllIncomeTotal) * 100
        Else
            ebitdamargin = 0
        End If
        ebitdamargin = Math.Round(ebitdamargin, 2)
        Return ebitdamargin
    End Function

    'SCORES -  These will be used in Analysis to determine whether a ranking is good or bad.
    Public Property ProfitablityScore() As Decimal
    ''' <summary>
    ''' These scores are set from outside; nothing in this class computes them.
    ''' </summary>
    Public Property LiquidityScore() As Decimal
    Public Property SolvencyScore() As Decimal
    Public Property ActivityScore() As Decimal
    Public Property AltmanZScorePerc() As Decimal

    ''' <summary>
    ''' Gives equal weight to each of the five scores.
    ''' </summary>
    Public Function TotalScore() As Decimal
        'Average of the individual scores
        Dim ts As Decimal
        Dim ranklist As New List(Of Decimal)
        ranklist.Add(ProfitablityScore)
        ranklist.Add(LiquidityScore)
        ranklist.Add(SolvencyScore)
        ranklist.Add(ActivityScore)
        ranklist.Add(AltmanZScorePerc)
        ' The score properties default to 0 until they are set, so any score left unset lowers the
        ' average. Scores of 80, 60, 70, 50 and 40 average to 60.
        ts = ranklist.Average()
        ' The average is rounded to a whole number.
        ts = Math.Round(ts)
        Return ts
    End Function

End Class
End Namespace
