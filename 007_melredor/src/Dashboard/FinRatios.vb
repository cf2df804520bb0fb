' Builds a financial-ratio dashboard section from rolling twelve-month income statements and
' balance sheets, scores it, and exports it to a spreadsheet. Init has to run first. It wraps the
' statements from DashboardShared in AccountingMeasures2 objects and calls _make to turn each one
' into a flat list and a heading tree of DashboardMeasure items. It stores those, plus a
' twelve-column history, in the public properties. Inside _make, GoalsReached turns the
' Good/Warning/Bad states of a heading's measures into a percentage that is written back onto the
' AccountingMeasures2. Score, RatingR and ExcelReport only read what Init stored: the first two
' combine current and prior-year measure states into one rating, and ExcelReport lays out
' statements and ratios on two sheets.
Imports melredor.GL

Namespace Dashboard
''' <summary>
''' Init has to run before Score, RatingR, GetCurrentMeasure or ExcelReport, since each of them
''' iterates lists or reads objects that only Init assigns.
''' </summary>
Public Class FinRatios
    Implements melredor.Dashboard.IDashboardElement
    Implements IDashboardScore

    ''' <summary>
    ''' Return pair of _make: l is the flat list in creation order, and root is a heading whose
    ''' children are the section headings, each holding its measures; every measure object sits in
    ''' both.
    ''' </summary>
    Private Class _MakeResult
        Public l As New List(Of DashboardMeasure)
        Public root As DashboardMeasure = DashboardMeasure.heading("Root")
    End Class

    Public ReadOnly Property Name As String Implements IDashboardElement.Name
        Get
            Return "Fin Ratios"
        End Get
    End Property

    ''' <summary>
    ''' Builds one full set of measures from acm2. acmBefore is used only as the last argument of
    ''' some create calls; other measures get a fixed text there instead, either a plain number or
    ''' one prefixed with &lt; or &gt;. Each section makes a heading and adds every measure to both
    ''' lst and the heading. It then scores the heading with GoalsReached before appending the score
    ''' row, so a score never counts its own state. The method also writes four section scores and
    ''' AltmanZScorePerc onto acm2, so it changes the object passed in.
    ''' </summary>
    Private Function _make(ddx As MelreDorContext, acm2 As AccountingMeasures2, acmBefore As AccountingMeasures2) As _MakeResult
        Dim res As New _MakeResult
        Dim lst As New List(Of DashboardMeasure)

        Dim heading As DashboardMeasure

        heading = DashboardMeasure.heading("Profitability Ratios")
        res.root.Children.Add(heading)

        Dim it As DashboardMeasure
        it = DashboardMeasure.create(ddx, "Gross Profit %", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.GrossProfitMargin, "dashboard.target.grossprofitmargin", acmBefore.GrossProfitMargin)
        ' Only some measures get a Code. Score looks measures up by these exact strings, so
        ' renaming one here makes Score get 0 for that ratio.
        it.Code = "grossprofitmargin"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Gross Operating Profit %", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.GrossOperatingProfitMargin, "dashboard.target.grossoperatingprofitmargin", acmBefore.GrossOperatingProfitMargin)
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Net Profit before tax (NBPT) %", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.NBPT_Margin, "dashboard.target.NBPT", acmBefore.NBPT_Margin)
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "EBITDA", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.EBITDA, "dashboard.target.ebitda", acmBefore.EBITDA)
        lst.Add(it) : heading.Children.Add(it)


        it = DashboardMeasure.create(ddx, "Interest coverage ratio (ICR)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.InterestCoverageRatio_ICR, "dashboard.target.InterestCoverageRatio_ICR", "1.5")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Return On Equity (ROE)", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.ReturnOnOwnersEquity, "dashboard.target.roe", acmBefore.ReturnOnOwnersEquity)
        it.Code = "ReturnOnEquity"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Return On Assets (ROA)", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.ReturnOnAssets, "dashboard.target.ReturnOnAssets", "6")
        it.Code = "ReturnOnAssets"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Return on capital employed  (ROCE)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.ReturnOnCapitalEmployed, "dashboard.target.ReturnOnCapitalEmployed", "8")
        lst.Add(it) : heading.Children.Add(it)


        it = DashboardMeasure.create(ddx, "Gross Margin Return on Inventory (GMROI)", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.GMROI, "dashboard.target.GMROI", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Break Even", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.BreakEven, "dashboard.target.BreakEven", "0")
        lst.Add(it) : heading.Children.Add(it)

        ' Spreads the yearly break-even figure over twelve months, rounded to 2 decimals: 1000
        ' becomes 83.33.
        it = DashboardMeasure.create(ddx, "Break Even Per Month", DashboardMeasure.DashboardMeasureType.MDecimal, Math.Round(acm2.BreakEven / 12, 2), "dashboard.target.BreakEvenPerMonth", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Margin of Safety", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.MarginOfSafety, "dashboard.target.MarginOfSafety", "0")
        lst.Add(it) : heading.Children.Add(it)

        ' Scored after the twelve measures above and before the score row and the three customer
        ' rows, so only those twelve feed ProfitablityScore. Example: 9 Good, 2 Warning and 1 Bad
        ' gives (9 + 1 + 0) / 12 * 100 = 83.33.
        acm2.ProfitablityScore = GoalsReached(heading)

        it = DashboardMeasure.create(ddx, "Profitablity Score", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.ProfitablityScore, "", "90")
        lst.Add(it) : heading.Children.Add(it)

        ' These three rows come after the score, so their states do not count toward
        ' ProfitablityScore. Their values come from acm2 methods that take ddx, and they have no
        ' config key.
        it = DashboardMeasure.create(ddx, "Customer Count", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.GetCustomerCount(ddx), "", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Avg Revenue Per Customer (ARPU)", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.AverageRevenuePerCustomer(ddx), "", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Avg Revenue Per Customer (ARPU) / Month", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.AverageRevenuePerCustomerPerMonth(ddx), "", "0")
        lst.Add(it) : heading.Children.Add(it)

        heading = DashboardMeasure.heading("Short term liquidity")
        res.root.Children.Add(heading)

        it = DashboardMeasure.create(ddx, "Current Ratio", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.CurrentRatio, "dashboard.target.currentratio", "0")
        it.Code = "CurrentRatio"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Quick Ratio", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.QuickRatio, "dashboard.target.quickratio", "0")
        it.Code = "QuickRatio"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Cash Ratio", DashboardMeasure.DashboardMeasureType.MRatio, acm2.CashRatio, "dashboard.target.CashRatio", "0.2")
        it.Code = "CashRatio"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Net Sales to Working Capital (Capital Turnover)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.NetSalesToWorkingCapital_CapitalTurnover, "dashboard.target.NetSalesToWorkingCapital_CapitalTurnover", "0")
        lst.Add(it) : heading.Children.Add(it)


        it = DashboardMeasure.create(ddx, "Inventory to working capital ratio", DashboardMeasure.DashboardMeasureType.MRatio, acm2.InventoryToWorkingCapitalRatio, "dashboard.target.InventoryToWorkingCapitalRatio", "<1")
        lst.Add(it) : heading.Children.Add(it)


        ' The five liquidity measures feed this score; for example, 3 Good and 2 Warning gives (3
        ' + 1) / 5 * 100 = 80.
        acm2.LiquidityScore = GoalsReached(heading)

        it = DashboardMeasure.create(ddx, "Liquidity Score", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.LiquidityScore, "", "90")
        lst.Add(it) : heading.Children.Add(it)


        heading = DashboardMeasure.heading("Financial sustainability")
        res.root.Children.Add(heading)

        it = DashboardMeasure.create(ddx, "Debt Ratio (Long Term Solvency)", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.DebtRatio, "dashboard.target.DebtRatio", "<0.6")
        it.Code = "DebtRatio"
        lst.Add(it) : heading.Children.Add(it)


        it = DashboardMeasure.create(ddx, "Debt/Equity Ratio (financial leverage)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.DebtEquityRatio, "dashboard.target.DebtEquityRatio", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Long-term debt to equity", DashboardMeasure.DashboardMeasureType.MRatio, acm2.LongTermDebtToEquity, "dashboard.target.LongTermDebtToEquity", "0.8")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Long-term Debt to Captalization", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.LongTermDebtToCapitalization, "dashboard.target.CapitalizationRatio", "35")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Non-current assets to Net worth", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.NonCurrentAssetsToNetWorth, "dashboard.target.NonCurrentAssetsToNetWorth", "<1.25")
        it.Code = "NonCurrentAssetsToNetWorth"
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Current liability ratio", DashboardMeasure.DashboardMeasureType.MRatio, acm2.CurrentLiabilityRatio, "dashboard.target.CurrentLiabilityRatio", "0.6")
        lst.Add(it) : heading.Children.Add(it)

        ' The six sustainability measures feed this percentage, which is separate from the
        ' weighted solvency figure that Score computes from coded measures.
        acm2.SolvencyScore = GoalsReached(heading)

        it = DashboardMeasure.create(ddx, "Solvency Score", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.SolvencyScore, "", "90")
        lst.Add(it) : heading.Children.Add(it)

        heading = DashboardMeasure.heading("Analysis of the Business Activity (Turnover Ratios)")
        res.root.Children.Add(heading)

        it = DashboardMeasure.create(ddx, "Asset Turnover Ratio  (Net Sales / Ave Current Assets)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.CurrentAssetTurnover, "dashboard.target.FixedAssetTurnover", "0")
        lst.Add(it) : heading.Children.Add(it)


        it = DashboardMeasure.create(ddx, "Total Asset turnover", DashboardMeasure.DashboardMeasureType.MRatio, acm2.TotalAssetTurnover, "dashboard.target.TotalAssetTurnover", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Receivables turnover - Days Sales Outstanding (DSO)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.DaysSalesOutstanding_DSO, "dashboard.target.DaysSalesOutstanding_DSO", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Accounts payable turnover - Days Payable Outstanding (DPO)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.DaysPayableOutstanding_DPO, "dashboard.target.DaysPayableOutstanding_DPO", "0")
        lst.Add(it) : heading.Children.Add(it)

        it = DashboardMeasure.create(ddx, "Inventory turnover (days inventory outstanding)", DashboardMeasure.DashboardMeasureType.MRatio, acm2.DaysInventoryOutstanding_DIO, "dashboard.target.DaysInventoryOutstanding_DIO", "<80")
        lst.Add(it) : heading.Children.Add(it)


        it = DashboardMeasure.create(ddx, "Cash Conversion Cycle", DashboardMeasure.DashboardMeasureType.MRatio, acm2.CashConversionCycle(), "dashboard.target.CashConversionCycle", "<75")
        lst.Add(it) : heading.Children.Add(it)

        ' The six turnover measures feed ActivityScore in the same way.
        acm2.ActivityScore = GoalsReached(heading)

        it = DashboardMeasure.create(ddx, "Activity Score", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.ActivityScore, "", "90")
        lst.Add(it) : heading.Children.Add(it)

        heading = DashboardMeasure.heading("Score Total")
        res.root.Children.Add(heading)

        it = DashboardMeasure.create(ddx, "AltMan Z score", DashboardMeasure.DashboardMeasureType.MDecimal, acm2.AltmanZScore, "dashboard.target.AltmanZScore", ">2.6")
        lst.Add(it) : heading.Children.Add(it)

        ' With a one-item list, AltmanZScorePerc becomes 100 for Good, 50 for Warning and 0 for
        ' any other state.
        acm2.AltmanZScorePerc = GoalsReached(New List(Of DashboardMeasure) From {it})


        ' Every value assigned onto acm2 in this method is already set by the time TotalScore is
        ' read here; whatever it is derived from lies in AccountingMeasures2.
        it = DashboardMeasure.create(ddx, "TotalScore", DashboardMeasure.DashboardMeasureType.MPercentage, acm2.TotalScore, "", "90")
        lst.Add(it) : heading.Children.Add(it)

        ' Replaces the empty list created by _MakeResult with the flat list; the tree under
        ' res.root holds the same objects.
        res.l = lst
        Return res
    End Function

    ''' <summary>
    ''' Linear search of the current measures by TargetConfigKey that returns the first match, or
    ''' Nothing when none matches; it reads MeasuresCurrent, so Init has to have run.
    ''' </summary>
    Public Function GetCurrentMeasure(configkey As String) As DashboardMeasure
        For Each mm In MeasuresCurrent
            If mm.TargetConfigKey = configkey Then Return mm
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds everything the other members read. Each AccountingMeasures2 pairs the income
    ''' statement at one offset with balance sheets at that offset and at twelve past it.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext, dshared As DashboardShared) Implements IDashboardElement.Init
        Dim acmCurrent = New AccountingMeasures2(dshared.IncomeStatement12MonthRolling(ddx, 1),
                                            dshared.BalanceSheet12MonthRolling(ddx, 1),
                                            dshared.BalanceSheet12MonthRolling(ddx, 13))

        ' The prior year pairs balance sheet offsets 13 and 25, twelve apart like the current
        ' year.
        Dim acmBefore = New AccountingMeasures2(dshared.IncomeStatement12MonthRolling(ddx, 13),
                                            dshared.BalanceSheet12MonthRolling(ddx, 13),
                                            dshared.BalanceSheet12MonthRolling(ddx, 25))

        ' Kept for ExcelReport, which reads their inc and bs statements for its Data sheet.
        Me.AccountingMeasureCurrent = acmCurrent
        Me.AccountingMeasurePrev = acmBefore

        ' The current set compares acmCurrent against acmBefore. The prior set passes acmBefore as
        ' both arguments, so its comparison values are its own. Both calls write scores onto their
        ' first AccountingMeasures2 argument, so acmBefore's scores end up as set by the second
        ' call.
        Dim resCurrent = _make(ddx, acmCurrent, acmBefore)
        Dim resBefore = _make(ddx, acmBefore, acmBefore)

        ' Score reads MeasuresCurrent and MeasuresBefore by Code; ExcelReport walks the two roots.
        MeasuresCurrent = resCurrent.l
        MeasuresCurrentRoot = resCurrent.root

        MeasuresBefore = resBefore.l
        MeasuresBeforeRoot = resBefore.root


        ' Twelve monthly columns. The loops below run to totalMonths and to totalMonths + 2,
        ' building more AccountingMeasures2 than columns so each month has a following entry to
        ' compare with.
        Dim totalMonths = 12

        'iterate through each month specified above, starting with the current and collecting each line item into a new DashboardMeasure6Month
        Dim lstAcm As New List(Of AccountingMeasures2)
        ' Entry i pairs offset i + 1 with balance sheet i + 13, so entry 0 matches acmCurrent and
        ' entry 12 matches acmBefore. With totalMonths at 12 this makes 15 entries, indexes 0 to
        ' 14.
        For i = 0 To totalMonths + 2
            Dim acm As New AccountingMeasures2(dshared.IncomeStatement12MonthRolling(ddx, i + 1),
                                            dshared.BalanceSheet12MonthRolling(ddx, i + 1),
                                            dshared.BalanceSheet12MonthRolling(ddx, i + 12 + 1))

            lstAcm.Add(acm)
        Next
        ' Index i holds the measures built from statement offset i + 1.
        AccountingMeasuresHistory = lstAcm

        Dim six As New List(Of DashboardMeasure6Month)

        Dim dictMeasures As New Dictionary(Of Integer, List(Of DashboardMeasure))
        For f = 0 To totalMonths
            ' Each month's measures compare entry f with entry f + 1, the next offset, so f up to
            ' 12 reads entries up to index 13. Every call also rewrites the section scores stored
            ' on lstAcm(f).
            dictMeasures(f) = _make(ddx, lstAcm(f), lstAcm(f + 1)).l
        Next

        ' Builds one history row per current measure by matching MeasureName across the monthly
        ' lists. Every list comes from _make, so the names line up; if two measures shared a name,
        ' the later match would overwrite the earlier one.
        For Each mm In Me.MeasuresCurrent
            Dim m As New DashboardMeasure6Month
            m.Name = mm.MeasureName

            For n = 0 To totalMonths
                For Each l In dictMeasures(n)
                    If l.MeasureName = mm.MeasureName Then
                        ' Month index n picks the column: n = 0 fills Amount_1 and n = 11 fills
                        ' Amount_12. Any other n matches no Case and leaves the row as it is.
                        Select Case n
                            Case 0 : m.Amount_1 = l.DecValue
                            Case 1 : m.Amount_2 = l.DecValue
                            Case 2 : m.Amount_3 = l.DecValue
                            Case 3 : m.Amount_4 = l.DecValue
                            Case 4 : m.Amount_5 = l.DecValue
                            Case 5 : m.Amount_6 = l.DecValue
                            Case 6 : m.Amount_7 = l.DecValue
                            Case 7 : m.Amount_8 = l.DecValue
                            Case 8 : m.Amount_9 = l.DecValue
                            Case 9 : m.Amount_10 = l.DecValue
                            Case 10 : m.Amount_11 = l.DecValue
                            Case 11 : m.Amount_12 = l.DecValue
                        End Select
                    End If
                Next
            Next
            six.Add(m)
        Next
        ' Replaced as a whole on each Init; a row holds one value for each monthly list in which
        ' its name was found.
        Me.MeasuresHistory = six


        ' Column headings come from a StatementEntry seeded with the end date of Data(1) of the
        ' shared twelve-month income statement. Header_1 to Header_12 are added in the same order
        ' as Amount_1 to Amount_12.
        Dim sr As New StatementEntry
        sr.HeadingsFromStartDate_MonthYear(dshared.IncomeStatement12.Data(1).DateEnd)
        MeasuresHistoryHeadings = New List(Of String)
        MeasuresHistoryHeadings.Add(sr.Header_1)
        MeasuresHistoryHeadings.Add(sr.Header_2)
        MeasuresHistoryHeadings.Add(sr.Header_3)
        MeasuresHistoryHeadings.Add(sr.Header_4)
        MeasuresHistoryHeadings.Add(sr.Header_5)
        MeasuresHistoryHeadings.Add(sr.Header_6)
        MeasuresHistoryHeadings.Add(sr.Header_7)
        MeasuresHistoryHeadings.Add(sr.Header_8)
        MeasuresHistoryHeadings.Add(sr.Header_9)
        MeasuresHistoryHeadings.Add(sr.Header_10)
        MeasuresHistoryHeadings.Add(sr.Header_11)
        MeasuresHistoryHeadings.Add(sr.Header_12)

    End Sub

    ''' <summary>
    ''' Flat lists in _make's creation order, used for lookups by Code or TargetConfigKey.
    ''' </summary>
    Public Property MeasuresCurrent As List(Of DashboardMeasure)
    Public Property MeasuresBefore As List(Of DashboardMeasure)

    ''' <summary>
    ''' Tree roots whose children are section headings and whose grandchildren are the measures;
    ''' ExcelReport walks these two levels.
    ''' </summary>
    Public Property MeasuresCurrentRoot As DashboardMeasure
    Public Property MeasuresBeforeRoot As DashboardMeasure

    ''' <summary>
    ''' One row per current measure, with twelve monthly values.
    ''' </summary>
    Public Property MeasuresHistory As List(Of DashboardMeasure6Month)

    Public Property MeasuresHistoryHeadings As List(Of String)

    ''' <summary>
    ''' Index i was built from statement offset i + 1; the two single objects are the current and
    ''' prior-year pair used by ExcelReport.
    ''' </summary>
    Public Property AccountingMeasuresHistory As List(Of AccountingMeasures2)
    Public Property AccountingMeasureCurrent As AccountingMeasures2
    Public Property AccountingMeasurePrev As AccountingMeasures2

    ''' <summary>
    ''' Averages a credit per measure, then scales it to a percentage rounded to 2 decimals. A
    ''' measure earns 1 for Good, 0.5 for Warning and 0 for anything else. Example: Good, Warning,
    ''' Bad, Good gives (1 + 0.5 + 0 + 1) / 4 * 100 = 62.5. Only the direct entries of the list
    ''' count; their own children are not visited.
    ''' </summary>
    Private Function GoalsReached(MeasureList As List(Of DashboardMeasure)) As Decimal
        Dim importants As New List(Of Decimal)

        ' The weight is always passed as 1 here, so every measure counts equally; a larger weight
        ' would raise that measure's share of the sum.
        Dim addMeasure = Sub(measure As DashboardMeasure, impo As Integer)
                             If measure.State = DashboardGoodWarningBad.Good Then
                                 importants.Add(impo)
                             ElseIf measure.State = DashboardGoodWarningBad.Warning Then
                                 importants.Add(impo / 2D)
                             Else
                                 importants.Add(0)
                             End If
                         End Sub

        For Each ch In MeasureList
            addMeasure(ch, 1)
        Next

        ' c counts every measure, Warning and Bad included, so a Bad state lowers the average
        ' instead of being skipped.
        Dim t As Decimal = 0
        Dim c = importants.Count
        t = importants.Sum()
        Dim p = (t / c) * 100
        p = Math.Round(p, 2)

        Return p
    End Function

    ''' <summary>
    ''' Overload for section headings that scores the heading's direct Children.
    ''' </summary>
    Private Function GoalsReached(root As DashboardMeasure) As Decimal
        Return GoalsReached(root.Children)
    End Function

    ''' <summary>
    ''' Combines current and prior-year states of eight coded measures into one figure. Each GetCode
    ''' result lies between -2 and 2, and the weights within each group and between the two groups
    ''' each add to 1, so the total stays between -2 and 2. RatingR's bands rely on that range.
    ''' </summary>
    Public ReadOnly Property Score As Decimal Implements IDashboardScore.Score
        Get
            ' Looks a code up in both flat lists, keeping the last match, and maps each state to
            ' points: Good 2, Warning 1, Bad -2, anything else 0. The prior period weighs 0.8 and
            ' the current 0.2, so current Good with prior Warning gives 2 * 0.2 + 1 * 0.8 = 1.2.
            ' If the current list lacks the code, the result is 0 regardless of the prior list.
            Dim GetCode = Function(code As String) As Decimal
                              Dim c As DashboardMeasure = Nothing
                              Dim b As DashboardMeasure = Nothing
                              For Each j In Me.MeasuresCurrent
                                  If j Is Nothing Then Continue For
                                  If j.Code = code Then
                                      c = j
                                  End If
                              Next
                              For Each j In Me.MeasuresBefore
                                  If j Is Nothing Then Continue For
                                  If j.Code = code Then
                                      b = j
                                  End If
                              Next
                              If c Is Nothing Then Return 0
                              Dim d As Decimal = 0
                              Dim e As Decimal = 0
                              If c.State = DashboardGoodWarningBad.Good Then
                                  d = d + 2
                              ElseIf c.State = DashboardGoodWarningBad.Warning Then
                                  d = d + 1
                              ElseIf c.State = DashboardGoodWarningBad.Bad Then
                                  d = d - 2
                              End If
                              If b.State = DashboardGoodWarningBad.Good Then
                                  e = e + 2
                              ElseIf b.State = DashboardGoodWarningBad.Warning Then
                                  e = e + 1
                              ElseIf b.State = DashboardGoodWarningBad.Bad Then
                                  e = e - 2
                              End If
                              Dim a As Decimal = d * 0.2 + e * 0.8
                              Return a
                          End Function

            '0.6 Financial sustainability
            '0.4 Profitability

            Dim debtRatio = GetCode("DebtRatio")
            Dim nonCurrent = GetCode("NonCurrentAssetsToNetWorth")
            Dim currentRatio = GetCode("CurrentRatio")
            Dim quickRatio = GetCode("QuickRatio")
            Dim cashRatio = GetCode("CashRatio")
            ' Weights 0.3, 0.15, 0.2, 0.2 and 0.15 add to 1, so if all five measures return 1.2
            ' the solvency figure is 1.2.
            Dim SolvencyScore As Decimal = debtRatio * 0.3 + nonCurrent * 0.15 + currentRatio * 0.2 + quickRatio * 0.2 + cashRatio * 0.15

            Dim roe = GetCode("ReturnOnEquity")
            Dim roa = GetCode("ReturnOnAssets")
            Dim grossProfit = GetCode("grossprofitmargin")
            ' Weights 0.5, 0.3 and 0.2 add to 1. The percentage scores that _make stores on
            ' AccountingMeasures2 are not used here.
            Dim ProfitabilityScore As Decimal = roe * 0.5 + roa * 0.3 + grossProfit * 0.2

            ' Example: solvency 1.2 and profitability 0.4 give 1.2 * 0.6 + 0.4 * 0.4 = 0.72 + 0.16
            ' = 0.88.
            Dim TotalScore As Decimal = SolvencyScore * 0.6 + ProfitabilityScore * 0.4

            Return TotalScore
        End Get
    End Property

    ''' <summary>
    ''' Pair returned by RatingR: a letter grade and its description.
    ''' </summary>
    Public Class ScoreResult
        Public Property Sign As String
        Public Property Description As String
    End Class

    ''' <summary>
    ''' Maps Score onto grades in bands 0.4 wide, testing from the top so the first bound met wins.
    ''' For example, 0.88 meets &gt;= 0.8 and gets A, exactly 0 gets BB, and -1.7 gets D. Since
    ''' Score stays at or above -2, the Else branch only catches values below that.
    ''' </summary>
    Public Function RatingR() As ScoreResult
        Dim ratio = Score
        Dim res As New ScoreResult
        Select Case ratio
            Case Is >= 1.6D
                res.Sign = "AAA"
                res.Description = "Excellent"
            Case Is >= 1.2D
                res.Sign = "AA"
                res.Description = "Very good"
            Case Is >= 0.8D
                res.Sign = "A"
                res.Description = "Good"
            Case Is >= 0.4D
                res.Sign = "BBB"
                res.Description = "Positive"
            Case Is >= 0D
                res.Sign = "BB"
                res.Description = "Normal"
            Case Is >= -0.4D
                res.Sign = "B"
                res.Description = "Satisfactory"
            Case Is >= -0.8D
                res.Sign = "CCC"
                res.Description = "Unsatisfactory"
            Case Is >= -1.2D
                res.Sign = "CC"
                res.Description = "Adverse"
            Case Is >= -1.6D
                res.Sign = "C"
                res.Description = "Bad"
            Case Is >= -2D
                res.Sign = "D"
                res.Description = "Critical"
            Case Else
                res.Sign = "-"
                res.Description = "Unknown"
        End Select
        Return res
    End Function

    ''' <summary>
    ''' One Data-sheet line: a label, the current and previous amounts, and an optional average.
    ''' </summary>
    Private Class ExcelReportRow
        Public Property name As String
        Public Property current As Decimal
        Public Property prev As Decimal
        Public Property avg As Decimal
    End Class
    ''' <summary>
    ''' Writes a workbook to fn with two sheets. The Data sheet holds the balance sheet and then the
    ''' income statement, current against previous period. The Ratios sheet holds measure values. It
    ''' reads AccountingMeasureCurrent, AccountingMeasurePrev and both measure roots, so Init has to
    ''' run first.
    ''' </summary>
    Public Sub ExcelReport(fn As String)
        If IO.File.Exists(fn) Then
            IO.File.Delete(fn)
        End If


        Dim xls As New AppCore.XLSSheetWriter(fn)
        xls.SetActiveSheet("Data")
        xls.WriteRow(Nothing, "Current", "Previous", "Average")
        ' The second header row gives the date span of each period's income statement as
        ' abbreviated month and four-digit year; the Average column gets no span.
        xls.WriteRow(Nothing, String.Format("{0:MMM yyyy} to {1:MMM yyyy}", AccountingMeasureCurrent.inc.DateStart, AccountingMeasureCurrent.inc.DateEnd), String.Format("{0:MMM yyyy} to {1:MMM yyyy}", AccountingMeasurePrev.inc.DateStart, AccountingMeasurePrev.inc.DateEnd))

        Dim WriteBalanceSheet = Sub()
                                    Dim acmCurrent = AccountingMeasureCurrent
                                    Dim acm = AccountingMeasurePrev


                                    Dim lst As New List(Of Dictionary(Of String, Object))


                                    ' Fills a missing average with the midpoint of current and
                                    ' previous: 100 and 60 give 80. A supplied average is kept
                                    ' unless it is exactly 0. When prev is 0, the average stays as
                                    ' it was.
                                    Dim WriteRow = Sub(row As ExcelReportRow)
                                                        If row.avg = 0 And row.prev <> 0 Then
                                                            row.avg = (row.current + row.prev) / 2
                                                        End If
                                                        xls.WriteRow(row.name, row.current, row.prev, row.avg)
                                                    End Sub

                                    xls.WriteHeadingRow("Balance sheet")

                                    'Owners equity
                                    WriteRow(New ExcelReportRow With {.name = "Capital", .current = acmCurrent.bs.typeOwnersCapitalTotal, .prev = acm.bs.typeOwnersCapitalTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Retained Income", .current = acmCurrent.bs.RetainedEarningsTotal, .prev = acm.bs.RetainedEarningsTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Profit/Loss This Period", .current = acmCurrent.bs.ComputedProfitLoss, .prev = acm.bs.ComputedProfitLoss})
                                    WriteRow(New ExcelReportRow With {.name = "Total Equity", .current = acmCurrent.bs.OwnersEquityTotal, .prev = acm.bs.OwnersEquityTotal})

                                    'Assets / Current Assets 
                                    xls.WriteBlankRow()
                                    WriteRow(New ExcelReportRow With {.name = "Cash & Equivalents", .current = acmCurrent.bs.CashAndEquivTotal, .prev = acm.bs.CashAndEquivTotal})
                                    ' Receivables, inventory and payables take their average from
                                    ' the prior-period object's Avg properties instead of the
                                    ' midpoint, unless that value is 0.
                                    WriteRow(New ExcelReportRow With {.name = "Acccounts Receivable", .current = acmCurrent.bs.AccountsReceivableTotal, .prev = acm.bs.AccountsReceivableTotal, .avg = acm.AvgAccountsReceivable})
                                    WriteRow(New ExcelReportRow With {.name = "Liquid Assets", .current = acmCurrent.bs.LiquidAssetsTotal, .prev = acm.bs.LiquidAssetsTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Inventory", .current = acmCurrent.bs.InventoryTotal, .prev = acm.bs.InventoryTotal, .avg = acm.AvgInventory})
                                    WriteRow(New ExcelReportRow With {.name = "Assets Current", .current = acmCurrent.bs.typeCurrentAssetsTotal, .prev = acm.bs.typeCurrentAssetsTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Current Assets Total", .current = acmCurrent.bs.CurrentAssetsTotal, .prev = acm.bs.CurrentAssetsTotal})

                                    'Assets / Non Current Assets 
                                    xls.WriteBlankRow()
                                    WriteRow(New ExcelReportRow With {.name = "Assets Non Current", .current = acmCurrent.bs.AssetFixedNonCurrentTotal, .prev = acm.bs.AssetFixedNonCurrentTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Assets Intangible", .current = acmCurrent.bs.typeAssetIntangibleTotal, .prev = acm.bs.typeAssetIntangibleTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Assets Non Current / Fixed Total", .current = acmCurrent.bs.FixedAssetsTotal, .prev = acm.bs.FixedAssetsTotal})

                                    'Assets total header
                                    xls.WriteBlankRow()
                                    WriteRow(New ExcelReportRow With {.name = "Total Assets", .current = acmCurrent.bs.AssetTotal, .prev = acm.bs.AssetTotal})

                                    'Liabilities
                                    xls.WriteBlankRow()
                                    WriteRow(New ExcelReportRow With {.name = "Current Liabilities", .current = acmCurrent.bs.typeCurrentLiabilityTotal, .prev = acm.bs.typeCurrentLiabilityTotal})
                                    WriteRow(New ExcelReportRow With {.name = "Leases Liabilities", .current = acmCurrent.bs.typeLiabilityLeases, .prev = acm.bs.typeLiabilityLeases})
                                    WriteRow(New ExcelReportRow With {.name = "Dividends Payable Liabilities", .current = acmCurrent.bs.typeLiabilityDividends, .prev = acm.bs.typeLiabilityDividends})
                                    WriteRow(New ExcelReportRow With {.name = "Accounts Payable", .current = acmCurrent.bs.AccountsPayableTotal, .prev = acm.bs.AccountsPayableTotal, .avg = acm.AvgAccountsPayable})
                                    WriteRow(New ExcelReportRow With {.name = "Notes Payable Liabilities", .current = acmCurrent.bs.typeLiabilityNotes, .prev = acm.bs.typeLiabilityNotes})
                                    WriteRow(New ExcelReportRow With {.name = "Tax Liabilities", .current = acmCurrent.bs.typeLiabilityTax, .prev = acm.bs.typeLiabilityTax})
                                    WriteRow(New ExcelReportRow With {.name = "Current Liabilities Total", .current = acmCurrent.bs.CurrentLiabilitiesTotal, .prev = acm.bs.CurrentLiabilitiesTotal})


                                    'Long term liabilities
                                    xls.WriteBlankRow()
                                    WriteRow(New ExcelReportRow With {.name = "Long Term Liabilities Total", .current = acmCurrent.bs.LongTermLiabilitiesTotal, .prev = acm.bs.LongTermLiabilitiesTotal})


                                    xls.WriteBlankRow()
                                    WriteRow(New ExcelReportRow With {.name = "Total Liabilities", .current = acmCurrent.bs.AllLiabilitiesTotal, .prev = acm.bs.AllLiabilitiesTotal})

                                    xls.WriteBlankRow()

                                End Sub


        Dim WriteIncomeStatement = Sub()
                                       Dim acmCurrent = AccountingMeasureCurrent
                                       Dim acm = AccountingMeasurePrev

                                       ' Income statement rows have only current and previous
                                       ' columns and no average.
                                       Dim WriteRow = Sub(row As ExcelReportRow)
                                                           xls.WriteRow(row.name, row.current, row.prev)
                                                       End Sub

                                       xls.WriteHeadingRow("Income Statement")

                                       WriteRow(New ExcelReportRow With {.name = "Sales", .current = acmCurrent.inc.AllSalesTotal, .prev = acm.inc.AllSalesTotal})
                                       WriteRow(New ExcelReportRow With {.name = "Cost of Sales", .current = acmCurrent.inc.AllCostOfSalesTotal, .prev = acm.inc.AllCostOfSalesTotal})
                                       WriteRow(New ExcelReportRow With {.name = "Gross Profit", .current = acmCurrent.inc.GrossProfit, .prev = acm.inc.GrossProfit})
                                       WriteRow(New ExcelReportRow With {.name = "Other Operating Income", .current = acmCurrent.inc.OperatingIncomeTotal, .prev = acm.inc.OperatingIncomeTotal})


                                       WriteRow(New ExcelReportRow With {.name = "Non Operating Income - Not Taxable", .current = acmCurrent.inc.typeIncomeNotTaxable, .prev = acm.inc.typeIncomeNotTaxable})
                                       WriteRow(New ExcelReportRow With {.name = "Non Operating Income - Dividends", .current = acmCurrent.inc.typeIncomeDividends, .prev = acm.inc.typeIncomeDividends})
                                       WriteRow(New ExcelReportRow With {.name = "Non Operating Income - Dividends Foreign", .current = acmCurrent.inc.typeIncomeDividendsForeign, .prev = acm.inc.typeIncomeDividendsForeign})
                                       WriteRow(New ExcelReportRow With {.name = "Non Operating Income - Asset Disposal", .current = acmCurrent.inc.typeIncomeAssetDisposal, .prev = acm.inc.typeIncomeAssetDisposal})
                                       WriteRow(New ExcelReportRow With {.name = "Non Operating Income - Foreign", .current = acmCurrent.inc.typeIncomeForeign, .prev = acm.inc.typeIncomeForeign})
                                       WriteRow(New ExcelReportRow With {.name = "Total Non Operating Income", .current = acmCurrent.inc.NonOperatingIncomeTotal, .prev = acm.inc.NonOperatingIncomeTotal})

                                       xls.WriteHeadingRow("Operating Expenses")
                                       WriteRow(New ExcelReportRow With {.name = "Variable Operating Expenses", .current = acmCurrent.inc.typeExpenseOperating, .prev = acm.inc.typeExpenseOperating})
                                       WriteRow(New ExcelReportRow With {.name = "Fixed Operating Expenses", .current = acmCurrent.inc.typeExpenseOperatingFixed, .prev = acm.inc.typeExpenseOperatingFixed})
                                       WriteRow(New ExcelReportRow With {.name = "Depreciation Expenses", .current = acmCurrent.inc.typeDepreciationTotal, .prev = acm.inc.typeDepreciationTotal})
                                       WriteRow(New ExcelReportRow With {.name = "Total Operating Expenses", .current = acmCurrent.inc.OperatingExpenseTotal, .prev = acm.inc.OperatingExpenseTotal})

                                       xls.WriteHeadingRow("Non Operating Expenses")
                                       WriteRow(New ExcelReportRow With {.name = "Non Operating Expenses", .current = acmCurrent.inc.typeExpenseNonOperating, .prev = acm.inc.typeExpenseNonOperating})
                                       WriteRow(New ExcelReportRow With {.name = "Interest Expenses", .current = acmCurrent.inc.typeExpenseInterestTotal, .prev = acm.inc.typeExpenseInterestTotal})
                                       WriteRow(New ExcelReportRow With {.name = "Other Expenses", .current = acmCurrent.inc.typeExpenseOther, .prev = acm.inc.typeExpenseOther})
                                       WriteRow(New ExcelReportRow With {.name = "Tax Expenses", .current = acmCurrent.inc.IncomeTaxExpenseTotal, .prev = acm.inc.IncomeTaxExpenseTotal})
                                       WriteRow(New ExcelReportRow With {.name = "Total Non Operating Expenses", .current = acmCurrent.inc.NonOperatingExpenseTotal, .prev = acm.inc.NonOperatingExpenseTotal})

                                       xls.WriteHeadingRow("Profit")
                                       WriteRow(New ExcelReportRow With {.name = "Net Operating Profit (before interest)", .current = acmCurrent.inc.NettOperatingProfit, .prev = acm.inc.NettOperatingProfit})
                                       WriteRow(New ExcelReportRow With {.name = "Net Profit before tax = NPBT (uitgesluit tax)", .current = acmCurrent.inc.NBPT_NettProfitBeforeTax, .prev = acm.inc.NBPT_NettProfitBeforeTax})
                                       WriteRow(New ExcelReportRow With {.name = "Net Profit before Tax & Interest (EBIT)", .current = acmCurrent.inc.EBIT_NettProfitBeforeTaxAndInterest, .prev = acm.inc.EBIT_NettProfitBeforeTaxAndInterest})
                                       WriteRow(New ExcelReportRow With {.name = "EBITDA (Earnings before int., taxes, depreciation and amortization)", .current = acmCurrent.inc.EBITDA_EarningsBeforeInterestTaxDepreciationAmortization, .prev = acm.inc.EBITDA_EarningsBeforeInterestTaxDepreciationAmortization})

                                       xls.WriteHeadingRow("Calculation Data")
                                       WriteRow(New ExcelReportRow With {.name = "Working Capital", .current = acmCurrent.WorkingCapital, .prev = acm.WorkingCapital})
                                       WriteRow(New ExcelReportRow With {.name = "Sales Plus Operating Income", .current = acmCurrent.SalesPlusOperatingIncome, .prev = acm.SalesPlusOperatingIncome})

                                       ' Auto-fit runs after both Data sections are written and
                                       ' before the Ratios sheet is made active.
                                       xls.AutoFitAll()
                                   End Sub


        WriteBalanceSheet()
        WriteIncomeStatement()

        ' First part of the Ratios sheet: one heading row per section and one row per measure,
        ' with the current value in the second column.
        xls.SetActiveSheet("Ratios")
        xls.WriteRow(Nothing, "Current", "Previous", "Average")


        For Each h1m In MeasuresCurrentRoot.Children
            xls.WriteHeadingRow(h1m.MeasureName)
            For Each itemmm In h1m.Children
                xls.WriteRow(itemmm.MeasureName, itemmm.DecValue)
            Next
        Next


        xls.SetActiveSheet("Ratios")
        xls.WriteBlankRow()

        ' Second part: for each prior section, a blank row, then one row per measure with the
        ' prior value in the third column. The fourth column gets a text that starts with @ and
        ' holds a formula averaging columns B and C of its own row through a {row} placeholder;
        ' how that text becomes a formula is up to XLSSheetWriter.
        For Each h1b In MeasuresBeforeRoot.Children
            xls.WriteBlankRow()
            For Each itembb In h1b.Children
                xls.WriteRow(Nothing, Nothing, itembb.DecValue, "@=(B{row}+C{row})/2")
            Next
        Next


        xls.AutoFitAll()

        xls.SaveAndClose()
    End Sub

End Class


End Namespace
