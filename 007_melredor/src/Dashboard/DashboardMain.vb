' Builds the data behind a dashboard. Run first refreshes a GL summary. It then precomputes
' twelve-month balance sheet and income statement figures and a last-month-to-date income
' statement. Each dashboard element receives these through one DashboardShared object. All
' statements share a single dictionary cache, so figures computed during a run stay available to
' the rolling-statement helpers. DashboardMeasure turns a value and a textual target such as
' ">=5%" into a good or bad state with formatted text.
Imports AppCore
Imports melredor.GL

Namespace Dashboard
    Public Class DashboardMain
        Inherits MaintenanceBase
        ''' <summary>
        ''' Stays Nothing until Run assigns it, so nothing should read it before Run has finished.
        ''' </summary>
        Public SharedD As DashboardShared
        Public Property BranchNo As Integer?

        ''' <summary>
        ''' The constructor fills this list in a fixed order, and Run initialises the elements in
        ''' that same order.
        ''' </summary>
        Dim Elements As List(Of IDashboardElement)
        Public Sub New()
            Elements = New List(Of IDashboardElement)
            Elements.Add(New FinRatios)
            Elements.Add(New StockDashboard)
            Elements.Add(New Sales2)
            Elements.Add(New SalesLead)
        End Sub

        ''' <summary>
        ''' Only the exact runtime type matches, so a subclass of T is not returned; with no match
        ''' the result is Nothing, the default of T.
        ''' </summary>
        Public Overloads Function GetElement(Of T)() As T
            For Each e As IDashboardElement In Elements
                If e.GetType = GetType(T) Then
                    Return CType(e, T)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The shared statements are built before the element loop because every element's Init
        ''' receives SharedD and may read them.
        ''' </summary>
        Public Overrides Sub Run(ddx As MelreDorContext)
            Dim glSummary As New GLSummary(False)
            AddHandler glSummary.Progress, Sub(perc As Integer, msg As String) ReportProgress(perc, "GL Summary:" & msg)
            glSummary.Run(newMelreDorContext(ddx))

            ' One dictionary is passed to every statement and kept as SharedD.sCache, so all
            ' calculations in this run share entries; each Run starts with an empty one.
            Dim scache As New Dictionary(Of String, Object)
            SharedD = New DashboardShared With {.sCache = scache, .brancho = BranchNo, .datum = Today, .CurrentMonth = DateRange.ThisMonth}

            ' Each callback reports step m out of 12 for its twelve-month calculation.
            Dim bso = New Action(Of Integer)(Sub(m As Integer) ReportTaskProgressNonPerc(12, m, String.Format("Pre: 12 Month Balance Sheet {0}", m)))
            SharedD.BalanceSheet12 = New BalanceSheet12(ddx, Today.Year, Today.Month, SharedD.brancho, 1000,
                                                        AddressOf bso.Invoke, scache, 12, GranularityTypes.Month)
            Dim iso = New Action(Of Integer)(Sub(m As Integer) ReportTaskProgressNonPerc(12, m, String.Format("Pre: 12 Month Income Statement {0}", m)))
            SharedD.IncomeStatement12 = New IncomeStatement12(ddx, Today.Year, Today.Month, SharedD.brancho, 1000, AddressOf iso.Invoke, scache, False, 12, GranularityTypes.Month)

            ReportProgress(80, "Income Statement Last Month Same Day")
            ' DateSerial rolls month 0 back to December of the previous year, so in January fromd
            ' is 1 December. On 15 March, fromd is 1 February and tod is 15 February. On 31 March,
            ' AddMonths clamps tod to the last day of February.
            Dim fromd = DateSerial(Today.Year, Today.Month - 1, 1)
            Dim tod = Today.AddMonths(-1)
            SharedD.IncomeStatementLastMonthSameDay = New IncomeStatement(fromd, tod, SharedD.brancho, 1000, scache, ddx, Nothing)

            For Each e As IDashboardElement In Elements
                ReportProgress(0, String.Format("Calculating: {0}", e.Name))
                e.Init(ddx, SharedD)
            Next
        End Sub

    End Class

    Public Class DashboardMeasure
        Enum DashboardMeasureType
            MDecimal
            MPercentage
            MWholeNumber
            MRatio
            MHeading
        End Enum
        Public Property MeasureType As DashboardMeasureType = DashboardMeasureType.MDecimal
        Public Property MeasureName As String
        Public Property Value As String
        Public Children As New List(Of DashboardMeasure)
        ''' <summary>
        ''' The configured value is looked up only when targetSC is not blank, and targetFallback is
        ''' used when that value is blank. The resulting text must not be Nothing, because the
        ''' Target setter calls Contains on it. Assigning Target parses the operator and number
        ''' before Update compares them.
        ''' </summary>
        Public Overloads Shared Function create(ddx As MelreDorContext, measure As String, measuretype As DashboardMeasureType, value As Decimal, targetSC As String, targetFallback As String) As DashboardMeasure
            Dim dm As New DashboardMeasure() With {.MeasureName = measure, .MeasureType = measuretype, .DecValue = value}
            Dim target As String = Nothing
            dm.TargetConfigKey = targetSC
            If Not String.IsNullOrWhiteSpace(targetSC) Then target = ddx.Config.getConfigStr(targetSC, True)
            If String.IsNullOrWhiteSpace(target) Then target = targetFallback
            dm.Target = target
            dm.Update()
            Return dm
        End Function
        ''' <summary>
        ''' Update is never called for a heading, so Value, Target and State keep their defaults.
        ''' </summary>
        Public Overloads Shared Function heading(caption As String) As DashboardMeasure
            Return New DashboardMeasure() With {.MeasureName = caption, .MeasureType = DashboardMeasureType.MHeading}
        End Function

        Public Property Target As String
            Get
                Return _target
            End Get
            Set(value As String)
                _target = value
                ' Two-character operators come first; otherwise ">=5" would match ">" and leave
                ' "=5", which fails to parse.
                Dim ops As New List(Of String)({">=", "<=", "<>", ">", "<"})
                Dim targetstr = value
                ' A target with no operator means greater than.
                CompareOp = ">"
                For Each s In ops
                    If targetstr.Contains(s) Then
                        CompareOp = s
                        ' Replace strips every occurrence of the matched operator, not just the
                        ' first.
                        targetstr = targetstr.Replace(s, "")
                        Exit For
                    End If
                Next
                targetstr = targetstr.Replace("%", "")
                Dim dec As Decimal
                ' Text that does not parse gives a target of 0; for example "abc" becomes "> 0".
                If Not Decimal.TryParse(targetstr, dec) Then dec = 0
                DecTarget = dec
            End Set
        End Property
        Dim _target As String
        Public Property Good As Boolean
        Public Property State As DashboardGoodWarningBad
        Public Property DecValue As Decimal
        Public Property DecTarget As Decimal
        Public Property CompareOp As String = ">"
        Public Property Code As String
        Public Property Section As String
        Public Property TargetConfigKey As String

        Public Sub Update()
            Dim isGood As Boolean
            ' Any other CompareOp leaves isGood False, so State is Bad. This method only ever sets
            ' Good or Bad.
            Select Case CompareOp
                Case ">"
                    isGood = DecValue > DecTarget
                Case ">="
                    isGood = DecValue >= DecTarget
                Case "<"
                    isGood = DecValue < DecTarget
                Case "<="
                    isGood = DecValue <= DecTarget
                Case "<>"
                    isGood = DecValue <> DecTarget
            End Select
            Me.Good = isGood
            If Me.Good Then
                Me.State = DashboardGoodWarningBad.Good
            Else
                Me.State = DashboardGoodWarningBad.Bad
            End If
            ' Rewriting Target below re-parses rounded text. For example, "<3.456" becomes
            ' "<3.46", and DecTarget would read 3.46 until the restore at the end puts back 3.456.
            Dim unroundedTarget As Decimal = Me.DecTarget
            Select Case Me.MeasureType
                Case DashboardMeasureType.MDecimal
                    Me.Value = String.Format("{0:0.00}", Me.DecValue)
                    ' Assigning Target here runs the setter again on the normalized text, which
                    ' yields the same operator; ">=5" becomes ">=5.00". DecTarget is restored below.
                    Me.Target = String.Format("{0}{1:0.00}", Me.CompareOp, Me.DecTarget)
                Case DashboardMeasureType.MPercentage
                    ' The "%" sits outside the format item, so the value is not scaled; 12.5 shows
                    ' as "12.50%".
                    Me.Value = String.Format("{0:0.00}%", Me.DecValue)
                    Me.Target = String.Format("{0}{1:0.00}%", Me.CompareOp, Me.DecTarget)
                Case DashboardMeasureType.MRatio
                    Me.Value = String.Format("{0:0.00}", Me.DecValue)
                    Me.Target = String.Format("{0}{1:0.00}", Me.CompareOp, Me.DecTarget)
                Case DashboardMeasureType.MWholeNumber
                    ' Only the displayed text is rounded; the comparison above already used the
                    ' unrounded values.
                    Me.Value = String.Format("{0:0}", Me.DecValue)
                    Me.Target = String.Format("{0}{1:0}", Me.CompareOp, Me.DecTarget)
                Case Else
                    Me.Value = String.Format("{0}", Me.DecValue)
                    Me.Target = String.Format("{0}{1}", Me.CompareOp, Me.DecTarget)
            End Select
            Me.DecTarget = unroundedTarget
        End Sub
    End Class

    Public Class DashboardMeasure6Month
        Inherits GL.StatementEntry

        ''' <summary>
        ''' Absolute values keep opposite amounts from cancelling; 5 and -5 total 10, so the entry
        ''' is not all zero.
        ''' </summary>
        Public ReadOnly Property IsAllZero As Boolean
            Get
                Dim tot As Decimal = 0
                tot += Math.Abs(Me.Amount_1)
                tot += Math.Abs(Me.Amount_2)
                tot += Math.Abs(Me.Amount_3)
                tot += Math.Abs(Me.Amount_4)
                tot += Math.Abs(Me.Amount_5)
                tot += Math.Abs(Me.Amount_6)
                Return tot = 0
            End Get
        End Property
    End Class

    Public Class DateRange
        Public FromDate As Date
        Public ToDate As Date
        Public Sub New()
        End Sub
        Public Sub New(fd As Date, td As Date)
            Me.FromDate = fd
            Me.ToDate = td
        End Sub
        ''' <summary>
        ''' Each access builds a new instance from the current date.
        ''' </summary>
        Overloads Shared ReadOnly Property ThisMonth As DateRange
            Get
                Return New DateRange(Utils.DateFirstDayOfMonth(Today), Utils.DateLastDayOfMonth(Today))
            End Get
        End Property
    End Class

    Public Class DashboardShared
        Public Property BalanceSheet12 As BalanceSheet12
        Public Property IncomeStatement12 As IncomeStatement12
        Public Property IncomeStatementLastMonthSameDay As IncomeStatement
        ''' <summary>
        ''' The window covers twelve whole months and ends N months back. In March with N = 0 it
        ''' runs from 1 April of the previous year to 31 March. With N = 1 it runs from 1 March of
        ''' the previous year to the end of February. Results are cached per N in the shared
        ''' dictionary, so sCache must be set first.
        ''' </summary>
        Public Function IncomeStatement12MonthRolling(ddx As MelreDorContext, N As Integer) As IncomeStatement
            Dim ckey = Utils.cachekeybuild("IncomeStatement12MonthRolling", N)
            If sCache.ContainsKey(ckey) Then
                Return sCache(ckey)
            End If
            Dim fromd = Utils.DateFirstDayOfMonth(Today.AddMonths(-(N + 11)))
            Dim tod = Utils.DateLastDayOfMonth(Today.AddMonths(-N))
            Dim isstmt As New IncomeStatement(fromd, tod, brancho, 1000, sCache, ddx, Nothing)
            sCache(ckey) = isstmt
            Return isstmt
        End Function

        ''' <summary>
        ''' Uses the same cache key scheme as the income statement helper; the balance sheet is
        ''' built as of tod, the last day of the month N months back.
        ''' </summary>
        Public Function BalanceSheet12MonthRolling(ddx As MelreDorContext, N As Integer) As BalanceSheet
            Dim ckey = Utils.cachekeybuild("BalanceSheet12MonthRolling", N)
            If sCache.ContainsKey(ckey) Then
                Return sCache(ckey)
            End If
            Dim fromd = Utils.DateFirstDayOfMonth(Today.AddMonths(-(N + 11)))
            Dim tod = Utils.DateLastDayOfMonth(Today.AddMonths(-N))
            Dim bs As New BalanceSheet(tod, brancho, 1000, False, sCache, ddx, False, Nothing)
            sCache(ckey) = bs
            Return bs
        End Function

        ''' <summary>
        ''' This must be assigned before either rolling method is called; Run assigns it when it
        ''' builds SharedD.
        ''' </summary>
        Public Property sCache As IDictionary(Of String, Object)
        Public Property brancho As Integer?
        Public Property datum As Date
        ''' <summary>
        ''' Defaults to the current month, and Run sets it again when it builds SharedD.
        ''' </summary>
        Property CurrentMonth As DateRange = DateRange.ThisMonth

    End Class
End Namespace
