' Holds one ledger account's statement row with 24 monthly budget records: the twelve months
' ending at a given date and the twelve before them. The per-month properties, totals and
' forecasts all read those records. The second constructor must run first, because it fills
' _budgets from the current and prior-year rows and a pool of stored budgets. CalcYTD or
' CalcYTDBalancheSheet must then run to set the year-to-date figures that
' YearToDatePercentageDiff, ToDictionary and PrintToConsole read. BudgetChartDatapoint copies one
' month's target, actual and date out of an entry.
Imports AppCore.Utils
Imports melredor.Stock.Forecasting

Namespace GL
Public Class Budget12Entry
    Inherits StatementEntry

    ''' <summary>
    ''' Keys 1 to 24, filled only by the second constructor. Key i is the month (i - 1) months
    ''' before DateEnd, so 1 is DateEnd's month and 13 is the same month a year earlier. Keys 1 to
    ''' 12 use the current row's amounts and 13 to 24 the prior-year row's.
    ''' </summary>
    Public _budgets As New Dictionary(Of Integer, Gl_Budget)

    Public Property YearToDateBudget As Decimal
    Public Property YearToDateActual As Decimal
    Public Property YearBudget As Decimal
    ''' <summary>
    ''' Relative gap between year-to-date actual and budget, in whole percent and always
    ''' non-negative. Actual 80 against budget 100 gives (1 - 0.8) * 100 = 20. Actual 120 also gives
    ''' 20, because Abs hides the sign, and 87.5 gives 12 after truncation. A zero budget with a
    ''' non-zero actual is reported as 100.
    ''' </summary>
    Public ReadOnly Property YearToDatePercentageDiff As Decimal
        Get
            If YearToDateActual = 0 And YearToDateBudget = 0 Then
                Return 0
            ElseIf YearToDateActual <> 0 And YearToDateBudget = 0 Then
                Return 100
            ElseIf YearToDateBudget = 0 Then
                Return 0
            Else
                Return Math.Abs(Math.Truncate((1 - (YearToDateActual / YearToDateBudget)) * 100D))
            End If

        End Get
    End Property

    ''' <summary>
    ''' Each numbered property below reads or writes the record under that key, so only the latest
    ''' twelve months are exposed. After the parameterless constructor the dictionary is empty and
    ''' these lookups throw KeyNotFoundException.
    ''' </summary>
    Public Property BudgetAmount1 As Decimal
        Get
            Return _budgets(1).target
        End Get
        Set(value As Decimal)
            _budgets(1).target = value
        End Set
    End Property
    Public Property BudgetAmount2 As Decimal
        Get
            Return _budgets(2).target
        End Get
        Set(value As Decimal)
            _budgets(2).target = value
        End Set
    End Property
    Public Property BudgetAmount3 As Decimal
        Get
            Return _budgets(3).target
        End Get
        Set(value As Decimal)
            _budgets(3).target = value
        End Set
    End Property
    Public Property BudgetAmount4 As Decimal
        Get
            Return _budgets(4).target
        End Get
        Set(value As Decimal)
            _budgets(4).target = value
        End Set
    End Property
    Public Property BudgetAmount5 As Decimal
        Get
            Return _budgets(5).target
        End Get
        Set(value As Decimal)
            _budgets(5).target = value
        End Set
    End Property
    Public Property BudgetAmount6 As Decimal
        Get
            Return _budgets(6).target
        End Get
        Set(value As Decimal)
            _budgets(6).target = value
        End Set
    End Property
    Public Property BudgetAmount7 As Decimal
        Get
            Return _budgets(7).target
        End Get
        Set(value As Decimal)
            _budgets(7).target = value
        End Set
    End Property
    Public Property BudgetAmount8 As Decimal
        Get
            Return _budgets(8).target
        End Get
        Set(value As Decimal)
            _budgets(8).target = value
        End Set
    End Property
    Public Property BudgetAmount9 As Decimal
        Get
            Return _budgets(9).target
        End Get
        Set(value As Decimal)
            _budgets(9).target = value
        End Set
    End Property
    Public Property BudgetAmount10 As Decimal
        Get
            Return _budgets(10).target
        End Get
        Set(value As Decimal)
            _budgets(10).target = value
        End Set
    End Property
    Public Property BudgetAmount11 As Decimal
        Get
            Return _budgets(11).target
        End Get
        Set(value As Decimal)
            _budgets(11).target = value
        End Set
    End Property
    Public Property BudgetAmount12 As Decimal
        Get
            Return _budgets(12).target
        End Get
        Set(value As Decimal)
            _budgets(12).target = value
        End Set
    End Property

    Public ReadOnly Property Actual1 As Decimal
        Get
            Return _budgets(1).Actual
        End Get
    End Property
    Public ReadOnly Property Actual2 As Decimal
        Get
            Return _budgets(2).Actual
        End Get
    End Property
    Public ReadOnly Property Actual3 As Decimal
        Get
            Return _budgets(3).Actual
        End Get
    End Property
    Public ReadOnly Property Actual4 As Decimal
        Get
            Return _budgets(4).Actual
        End Get
    End Property
    Public ReadOnly Property Actual5 As Decimal
        Get
            Return _budgets(5).Actual
        End Get
    End Property
    Public ReadOnly Property Actual6 As Decimal
        Get
            Return _budgets(6).Actual
        End Get
    End Property
    Public ReadOnly Property Actual7 As Decimal
        Get
            Return _budgets(7).Actual
        End Get
    End Property
    Public ReadOnly Property Actual8 As Decimal
        Get
            Return _budgets(8).Actual
        End Get
    End Property
    Public ReadOnly Property Actual9 As Decimal
        Get
            Return _budgets(9).Actual
        End Get
    End Property
    Public ReadOnly Property Actual10 As Decimal
        Get
            Return _budgets(10).Actual
        End Get
    End Property
    Public ReadOnly Property Actual11 As Decimal
        Get
            Return _budgets(11).Actual
        End Get
    End Property
    Public ReadOnly Property Actual12 As Decimal
        Get
            Return _budgets(12).Actual
        End Get
    End Property

    Public ReadOnly Property BudgetPercentageDiff1 As Decimal
        Get
            Return _budgets(1).PercentageDiff
        End Get
    End Property

    Public ReadOnly Property BudgetPercentageDiff2 As Decimal
        Get
            Return _budgets(2).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff3 As Decimal
        Get
            Return _budgets(3).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff4 As Decimal
        Get
            Return _budgets(4).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff5 As Decimal
        Get
            Return _budgets(5).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff6 As Decimal
        Get
            Return _budgets(6).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff7 As Decimal
        Get
            Return _budgets(7).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff8 As Decimal
        Get
            Return _budgets(8).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff9 As Decimal
        Get
            Return _budgets(9).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff10 As Decimal
        Get
            Return _budgets(10).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff11 As Decimal
        Get
            Return _budgets(11).PercentageDiff
        End Get
    End Property
    Public ReadOnly Property BudgetPercentageDiff12 As Decimal
        Get
            Return _budgets(12).PercentageDiff
        End Get
    End Property

    ''' <summary>
    ''' Each read refits the whole least-squares model, so reading all twelve runs twelve fits over
    ''' the same points.
    ''' </summary>
    Public ReadOnly Property LeastSquares1 As Decimal
        Get
            Return LeastSquares(1)
        End Get
    End Property
    Public ReadOnly Property LeastSquares2 As Decimal
        Get
            Return LeastSquares(2)
        End Get
    End Property
    Public ReadOnly Property LeastSquares3 As Decimal
        Get
            Return LeastSquares(3)
        End Get
    End Property
    Public ReadOnly Property LeastSquares4 As Decimal
        Get
            Return LeastSquares(4)
        End Get
    End Property
    Public ReadOnly Property LeastSquares5 As Decimal
        Get
            Return LeastSquares(5)
        End Get
    End Property
    Public ReadOnly Property LeastSquares6 As Decimal
        Get
            Return LeastSquares(6)
        End Get
    End Property
    Public ReadOnly Property LeastSquares7 As Decimal
        Get
            Return LeastSquares(7)
        End Get
    End Property
    Public ReadOnly Property LeastSquares8 As Decimal
        Get
            Return LeastSquares(8)
        End Get
    End Property
    Public ReadOnly Property LeastSquares9 As Decimal
        Get
            Return LeastSquares(9)
        End Get
    End Property
    Public ReadOnly Property LeastSquares10 As Decimal
        Get
            Return LeastSquares(10)
        End Get
    End Property
    Public ReadOnly Property LeastSquares11 As Decimal
        Get
            Return LeastSquares(11)
        End Get
    End Property
    Public ReadOnly Property LeastSquares12 As Decimal
        Get
            Return LeastSquares(12)
        End Get
    End Property

    ''' <summary>
    ''' Amounts(i - 1) pairs with _budgets(i), the same offset the constructor uses, so each line
    ''' shows one month's actual against its target. The {4} placeholder puts the month label first.
    ''' </summary>
    Public Sub PrintToConsole()
        Console.WriteLine(Name)
        For i = 1 To 12
            Console.WriteLine("  {4}   {0:n2}/{1:n2} {2}% LS:{3:n2}", Amounts(i - 1), _budgets(i).target, _budgets(i).PercentageDiff, LeastSquares(i), _budgets(i).DatumString)
        Next
        Console.WriteLine("Avg:{0:n2}", Average)
        Console.WriteLine("YTD Budget:{0:n2}", YearToDateBudget)
        Console.WriteLine("YTD Actual:{0:n2}", YearToDateActual)

    End Sub

    ''' <summary>
    ''' Flattens the account, the year-to-date totals and the latest twelve months into named
    ''' columns. Month keys come from DatumString, so two records with the same label would leave
    ''' only the later one's values.
    ''' </summary>
    Public Function ToDictionary() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)
        result("Account") = FullName
        result("YTD Budget") = YearToDateBudget
        result("YTD Actual") = YearToDateActual
        Dim b As Gl_Budget
        For i = 1 To 12
            b = _budgets(i)
            result(String.Format("{0} Budget", b.DatumString)) = b.target
            result(String.Format("{0} Actual", b.DatumString)) = b.Actual
        Next

        Return result

    End Function

    ''' <summary>
    ''' Leaves _budgets empty, so the per-month properties and calculations cannot be used until
    ''' records are added under keys 1 to 12 or 1 to 24.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property DateEnd As Date

    ''' <summary>
    ''' Both rows must carry at least twelve amounts. Index 1 is Datum's month, index 12 is eleven
    ''' months earlier, and indices 13 to 24 read rowPrev12 from position 0.
    ''' </summary>
    Public Sub New(row As StatementEntry, rowPrev12 As StatementEntry, Datum As Date, all As IndexedContainer(Of Gl_Budget), branchno As Integer)
        PropertyTransferNotSameType(row, Me)
        FullName = coalesceEmpty(row.FullName, row.Name)
        DateEnd = Datum
        Dim D As Date
        Dim budget As Gl_Budget
        For i = 1 To 24
            ' Walks back one month per step; with Datum in March, i = 2 is February and i = 13 is
            ' March of the prior year.
            D = Datum.AddMonths((i - 1) * -1)
            budget = Nothing
            Dim templ As New Gl_Budget With {.month_ = D.Month, .year_ = D.Year}
            ' The template narrows the pool by year and month, and the loop then also requires the
            ' account number to match; the first match wins.
            Dim candidates = all.FindAllByTemplate("year.month", templ)
            For Each b In candidates
                If b.month_ = D.Month AndAlso b.year_ = D.Year AndAlso b.glaccno = row.AccountNo Then
                    budget = b
                    Exit For
                End If
            Next
            ' With no stored record for this account and month, a blank one is created so every
            ' key 1 to 24 is always filled.
            If budget Is Nothing Then budget = New Gl_Budget
            ' Change events are held back while month, year, actual and account fields are
            ' written, and resumed once the record is consistent.
            budget.SuspendPropertyChangeEvent()
            budget.month_ = D.Month
            budget.year_ = D.Year
            If i <= 12 Then
                budget.Actual = row.Amounts(i - 1)
            Else
                budget.Actual = rowPrev12.Amounts(i - 12 - 1)
            End If
            budget.AccountDescr = row.Name
            budget.glaccno = row.AccountNo
            budget.branchno = branchno
            budget.ResumePropertyChangeEvent()
            _budgets(i) = budget
        Next
    End Sub

    ''' <summary>
    ''' Sums actual and target over records after begin and no later than the end of the current
    ''' month. YearBudget adds all twelve targets regardless of date. Only keys 1 to 12 are used, so
    ''' months outside that window never count.
    ''' </summary>
    Public Sub CalcYTD(begin As Date)
        YearToDateActual = 0
        YearToDateBudget = 0
        YearBudget = 0
        Dim b As Gl_Budget
        For i = 1 To 12
            b = _budgets(i)
            If b.AfterDate(begin) And b.BeforeOrOnDate(Date.Today.DateLastDayOfMonth) Then
                YearToDateActual += b.Actual
                YearToDateBudget += b.target
            End If
            YearBudget += b.target
        Next

    End Sub

    ''' <summary>
    ''' Takes one record's values instead of summing. Looping from 12 down to 1 means the last
    ''' qualifying assignment is the lowest index, i.e. the most recent month in range. YearBudget
    ''' always ends as key 1's target.
    ''' </summary>
    Public Sub CalcYTDBalancheSheet(begin As Date)
        YearToDateActual = 0
        YearToDateBudget = 0
        YearBudget = 0
        Dim b As Gl_Budget
        For i = 12 To 1 Step -1
            b = _budgets(i)
            If b.AfterDate(begin) And b.BeforeOrOnDate(Date.Today.DateLastDayOfMonth) Then
                YearToDateActual = b.Actual
                YearToDateBudget = b.target
            End If
            YearBudget = b.target
        Next
    End Sub

    ''' <summary>
    ''' The fit uses the month indices as X, so X = 1 is DateEnd's month and larger X is older.
    ''' Math.Round with two places rounds halves to even, so 2.345 becomes 2.34.
    ''' </summary>
    Public Function LeastSquares(ByVal PredictX As Integer) As Decimal
        Dim k = ActualDatapoints()
        Dim l = k.WithOutOutliers2xStdDev()
        Dim ls As New LeastSquares(l)
        Return Math.Round(ls.Solve(PredictX), 2)
    End Function


    ''' <summary>
    ''' Scans from the oldest month (24) to the newest (1) so that leading zeros can be dropped.
    ''' Months not yet in the past are skipped.
    ''' </summary>
    Public Function ActualDatapoints() As DatapointList
        Dim k As New DatapointList
        Dim i = 1
        Dim bstarted As Boolean = False
        Dim row As Datapoint
        For monthIndex = 24 To 1 Step -1
            Dim D As Date = DateEnd.AddMonths((monthIndex - 1) * -1)
            Dim budget = _budgets(monthIndex)

            If Not budget.IsInPast Then Continue For
            ' Zero actuals are skipped only until the first non-zero one. If months 24 to 20 are 0
            ' and 19 is 500, points start at 19, and a later 0 at month 10 is still kept.
            If bstarted = False AndAlso budget.Actual = 0 Then Continue For
            bstarted = True
            row = New Datapoint(monthIndex, budget.Actual)
            row.Datum = budget.Datum
            k.Add(row)
            i += 1
        Next
        k.Enhance()
        Return k
    End Function

    ''' <summary>
    ''' Averages the same filtered points used for the forecast, so a leading run of zero months
    ''' does not pull it down. The result is rounded half-to-even to two places.
    ''' </summary>
    Public Overrides Function Average() As Decimal
        Dim apoints = ActualDatapoints()
        Return Math.Round(apoints.Average(), 2)
    End Function

    ''' <summary>
    ''' Recomputes the datapoints on every read.
    ''' </summary>
    Public ReadOnly Property AverageProp As Decimal
        Get
            Return Average()
        End Get
    End Property

End Class

''' <summary>
''' Copies values when constructed, so later edits to the entry's records are not reflected. idx can
''' be any key from 1 to 24.
''' </summary>
Public Class BudgetChartDatapoint
    ''' <summary>
    ''' The point for month idx of the entry: its target as Budget, its actual and its month's date.
    ''' </summary>
    Public Sub New(entry As Budget12Entry, idx As Integer)
        Dim b As Gl_Budget = entry._budgets(idx)
        Budget = b.target
        Actual = b.Actual
        Datum = b.Datum
    End Sub

    ''' <summary>
    ''' Nullable, although the constructor always assigns both Budget and Actual from the record.
    ''' </summary>
    Public Property Budget As System.Nullable(Of Decimal)
    Public Property Actual As System.Nullable(Of Decimal)
    Public Property Datum As Date

End Class
End Namespace
