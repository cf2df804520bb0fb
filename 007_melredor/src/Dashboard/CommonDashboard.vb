' Shared base for dashboards, turning GL account summaries into KeyValue series for charts. Each
' series helper runs a GL.sGLaccount_Summary for a date range with the instance's branch and
' shared scache, then reduces the accounts of the requested types to one figure according to
' CommonDashboardDtCr. Monthly series give one point per month, oldest first. The per-account
' helper gives one point per account. Subclasses wrap these helpers behind keyed calls to Cache.
Imports melredor.GL

Namespace Dashboard
    Public Class CommonDashboard
        ''' <summary>
        ''' One cache per dashboard instance, reached only through Cache.
        ''' </summary>
        Private _cache As New OneCache
        Protected Function Cache(key As String, act As OneCache.GetVal) As Object
            Return _cache.Cache(key, act)
        End Function



        Public _ddx As MelreDorContext
        ''' <summary>
        ''' Handed to every summary Run as its shared cache.
        ''' </summary>
        Public Property scache As IDictionary(Of String, Object) = Nothing
        Public Property branchno As Integer? = Nothing
        Public Sub New(ByVal ddx As MelreDorContext, scd As IDictionary(Of String, Object), branchno As Integer?)
            Me.scache = scd
            Me.branchno = branchno
            _ddx = ddx
        End Sub

        ''' <summary>
        ''' Chooses which summed figure a series reports: the net in either direction, or one side
        ''' alone.
        ''' </summary>
        Public Enum CommonDashboardDtCr
            Debit_min_Credit
            Credit_min_Debit
            Debit
            Credit
        End Enum


        Public Function _SeriesGLmonths(acctype As String, debit_min_credit As CommonDashboard.CommonDashboardDtCr, historyN As Integer) As List(Of KeyValue)
            Return _SeriesGLmonths(New String() {acctype}, debit_min_credit, historyN)
        End Function
        ''' <summary>
        ''' The loop goes from historyN down to 0, so it yields historyN+1 monthly points, oldest
        ''' first. Each point covers the first to last day of its month. The label puts the year
        ''' first, then the unpadded month number.
        ''' </summary>
        Public Function _SeriesGLmonths(acctypes() As String, debit_min_credit As CommonDashboard.CommonDashboardDtCr, historyN As Integer) As List(Of KeyValue)
            Dim lst As New List(Of KeyValue)

            Dim d1 As Date 'first day of the month
            Dim d2 As Date 'last day of the month


            Dim dtFrom As Date = Date.Today.AddMonths(0 - historyN)
            dtFrom = DateFirstDayOfMonth(dtFrom)

            d1 = New Date(1, 1, 1)

            For x = historyN To 0 Step -1

                d2 = Date.Today.AddMonths(x * -1)
                d2 = AppCore.Utils.DateLastDayOfMonth(d2)

                d1 = DateFirstDayOfMonth(Date.Today.AddMonths(x * -1))
                Dim sum = New GL.sGLaccount_Summary
                sum.branchno = Me.branchno


                sum.Run(d1, d2, 0, scache, Me._ddx)


                Dim row_to_add = New KeyValue With {
                    .Month = String.Format("{1}/{0}", d2.Month, d2.Year)
                }


                Select Case debit_min_credit
                    Case CommonDashboardDtCr.Debit_min_Credit
                        row_to_add.Value = (sum.SumListDebitMinCredit(sum.byType(acctypes)))
                    Case CommonDashboardDtCr.Credit_min_Debit
                        row_to_add.Value = (sum.SumListCreditMinDebit(sum.byType(acctypes)))
                    Case CommonDashboardDtCr.Debit
                        row_to_add.Value = (sum.SumListDebit(sum.byType(acctypes)))
                    Case CommonDashboardDtCr.Credit
                        row_to_add.Value = (sum.SumListCredit(sum.byType(acctypes)))
                End Select

                lst.Add(row_to_add)
            Next
            Return lst
        End Function


        Public Function _SeriesGLBalanceSheetmonths(acctype As String, debit_min_credit As CommonDashboard.CommonDashboardDtCr, historyN As Integer) As List(Of KeyValue)
            Return _SeriesGLBalanceSheetmonths(New String() {acctype}, debit_min_credit, historyN)
        End Function
        ''' <summary>
        ''' The summary runs with no start date, so each point is the balance from the beginning up
        ''' to that month's last day. Datum carries the month-end date.
        ''' </summary>
        Public Function _SeriesGLBalanceSheetmonths(acctypes() As String, debit_min_credit As CommonDashboard.CommonDashboardDtCr, historyN As Integer) As List(Of KeyValue)
            Dim lst As New List(Of KeyValue)

            Dim d2 As Date


            Dim dtFrom As Date = Date.Today.AddMonths(0 - historyN)
            dtFrom = DateFirstDayOfMonth(dtFrom)

            Dim ddx = Main.newMelreDorContext
            For x = historyN To 0 Step -1

                d2 = Date.Today.AddMonths(x * -1)
                d2 = AppCore.Utils.DateLastDayOfMonth(d2)

                Dim sum = New GL.sGLaccount_Summary
                sum.branchno = Me.branchno
                sum.Run(Nothing, d2, 0, scache, Me._ddx)

                Dim row_to_add = New KeyValue With {
                    .Month = String.Format("{1}/{0}", d2.Month, d2.Year), .Datum = d2
                }

                Select Case debit_min_credit
                    Case CommonDashboardDtCr.Debit_min_Credit
                        row_to_add.Value = (sum.SumListDebitMinCredit(sum.byType(acctypes)))
                    Case CommonDashboardDtCr.Credit_min_Debit
                        row_to_add.Value = (sum.SumListCreditMinDebit(sum.byType(acctypes)))
                    Case CommonDashboardDtCr.Debit
                        row_to_add.Value = (sum.SumListDebit(sum.byType(acctypes)))
                    Case CommonDashboardDtCr.Credit
                        row_to_add.Value = (sum.SumListCredit(sum.byType(acctypes)))
                End Select

                lst.Add(row_to_add)
            Next
            Return lst
        End Function

        ''' <summary>
        ''' One summary covers the historyN full months before the current month. For example, with
        ''' historyN 3 it runs from the first day of three months back to the last day of last
        ''' month. Each account's figure is then divided by historyN to give a monthly average.
        ''' </summary>
        Function _SeriesGLmonthsAveragePerAccount(acctypes() As String, debit_min_credit As CommonDashboard.CommonDashboardDtCr, historyN As Integer) As List(Of KeyValue)
            Dim lst As New List(Of KeyValue)

            Dim d1 As Date 'first day of the month
            Dim d2 As Date 'last day of the month


            Dim dtFrom As Date = Date.Today.AddMonths(0 - historyN)
            dtFrom = DateFirstDayOfMonth(dtFrom)

            d1 = New Date(1, 1, 1)
            d1 = DateFirstDayOfMonth(Date.Today.AddMonths(historyN * -1))
            d2 = AppCore.Utils.DateLastDayOfMonth(Date.Today.AddMonths(-1))

            Dim sum = New GL.sGLaccount_Summary
            sum.branchno = Me.branchno
            sum.Run(d1, d2, 1, scache, Me._ddx)

            Dim AddAccount = Sub(acc As sGLaccount)
                                 ' Month holds the account path and Ref the account number, so
                                 ' this series is labelled by account rather than by month.
                                 Dim row_to_add = New KeyValue With {
                                     .Month = acc.CPath,
                                     .Ref = acc.AccountNo
                                 }


                                 Select Case debit_min_credit
                                     Case CommonDashboardDtCr.Debit_min_Credit
                                         row_to_add.Value = acc.DebitMinCredit
                                     Case CommonDashboardDtCr.Credit_min_Debit
                                         row_to_add.Value = acc.CreditMinDebit
                                     Case CommonDashboardDtCr.Debit
                                         row_to_add.Value = acc.Debit
                                     Case CommonDashboardDtCr.Credit
                                         row_to_add.Value = acc.Credit
                                 End Select

                                 ' The division is Decimal, so a historyN of 0 raises
                                 ' DivideByZeroException.
                                 row_to_add.Value = row_to_add.Value / historyN

                                 ' Only accounts with a positive average enter the list.
                                 If row_to_add.Value > 0 Then
                                     lst.Add(row_to_add)
                                 End If
                             End Sub

            ' Walks three levels: each account of the requested types, its children, and their
            ' children. Anything deeper is not listed.
            For Each acctype In sum.byType(acctypes)
                AddAccount(acctype)
                For Each acc1 In acctype.Children
                    AddAccount(acc1)
                    For Each acc2 In acc1.Children
                        AddAccount(acc2)
                    Next
                Next
            Next

            ' The sort is ascending by value, so the largest average ends up last.
            lst.Sort(Function(x, y)
                         Return x.Value.CompareTo(y.Value)
                     End Function)
            Return lst
        End Function

    End Class
End Namespace
