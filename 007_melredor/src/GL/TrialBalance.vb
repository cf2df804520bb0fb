' Builds a trial balance: Run loads account summaries through sGLaccount_Summary, picks
' balance-sheet and profit/loss rows, sorts them, totals debits and credits and turns the rows
' into StatementEntry trees in Entries, ending with a Total row. In date-range mode, profit/loss
' accounts cover only DateFrom to DateTo, and earlier profit/loss appears as one calculated row.
' PrintToConsole reads Entries, so it needs Run first.
Imports AppCore
Imports System.ComponentModel

Namespace GL

	Public Class StatementBase
		''' <summary>
		''' The counter starts at 0, so the first NextID call returns 1 and each later call returns
		''' one more, per instance.
		''' </summary>
		Private _nextID As Integer = 0
		Protected Function NextID() As Integer
			_nextID += 1
			Return _nextID
		End Function

	End Class

	Public Class TrialBalance
		Public Property Entries As New List(Of StatementEntry)

		Public Property Data As List(Of sGLaccount)

		Public Property branchno As Integer? = Nothing
		Public Property projectno As Integer? = Nothing


		Public Property HideZeroAccounts As Boolean = False

		Public Property forDateRange As Boolean = False


		''' <summary>
		''' Passed as the depth to each summary, but the totals in Run count at most three levels
		''' however high this is.
		''' </summary>
		Public Property LevelsShown As Integer = 1000

		Public Property DateFrom As Date
		Public Property DateTo As Date



		Public Sub New(pStart As Date, pEnd As Date)
			DateFrom = pStart
			DateTo = pEnd
		End Sub

		''' <summary>
		''' Account numbers for the synthetic rows: the calculated prior profit/loss row
		''' (Integer.MaxValue) and the Total entry, one below it.
		''' </summary>
		Public Const AccountNoCalculatedPL = 2147483647
		Public Const AccountNoTotals = 2147483646

		Public Property cache As IDictionary(Of String, Object) = Nothing

		Public Property DebitTotal As Decimal
		Public Property CreditTotal As Decimal

		Public Property GLSummaryForDateRange As sGLaccount_Summary

		Public Sub Run(ddx As MelreDorContext)

			' These locals shadow the GLSummaryForDateRange property, which is why the range
			' summary is stored through Me below.
			Dim GLSummaryForDateRange As New sGLaccount_Summary() With {.branchno = branchno, .projectno = projectno}
			Dim GLSummary_AsAtDateTo As New sGLaccount_Summary With {.branchno = branchno, .projectno = projectno}

			' New Date is Date.MinValue, so this summary covers all postings up to DateTo, giving
			' cumulative balances.
			GLSummary_AsAtDateTo.Run(New Date, DateTo, LevelsShown, cache, ddx)
			GLSummaryForDateRange.Run(DateFrom, DateTo, LevelsShown, cache, ddx)


			Me.GLSummaryForDateRange = GLSummaryForDateRange

			Dim profLoss_ArrayOfExpense = (From q In Glacctype.List_ExpenseIncome() Select q.acctype)

			Dim BalSheeet_ArrayOfExpense = (From q In Glacctype.List_AssetEquityLiability() Select q.acctype)

			Dim out As New List(Of sGLaccount)
			Dim totalDebitBS As Decimal = 0
			Dim totalCreditBS As Decimal = 0


			If Me.forDateRange Then

				Dim lastPeriodCalc_ShowPreviousPeriodProfLoss As New sGLaccount_Summary With {.branchno = branchno, .projectno = projectno}
				' Opening figures run up to the day before DateFrom, and only their profit/loss
				' types are used to build one carried-forward row filed as retained earnings.
				lastPeriodCalc_ShowPreviousPeriodProfLoss.Run(New Date, DateFrom.AddDays(-1), 1000, cache, ddx)
				Dim pnlc_NetIncome As Decimal = lastPeriodCalc_ShowPreviousPeriodProfLoss.byType(profLoss_ArrayOfExpense.ToArray).Sum(Function(a) a.SumCreditMinDebit)


				Dim pnlc_debit As Decimal = lastPeriodCalc_ShowPreviousPeriodProfLoss.byType(profLoss_ArrayOfExpense.ToArray).Sum(Function(a) a.RawSumDebit)
				Dim pnlc_credit As Decimal = lastPeriodCalc_ShowPreviousPeriodProfLoss.byType(profLoss_ArrayOfExpense.ToArray).Sum(Function(a) a.RawSumCredit)

				Dim balanceB4DateFrom As Decimal = pnlc_NetIncome


				Dim pnlc As New sGLaccount
				pnlc.Name = "Profit/Loss previous period (calculated)"
				If balanceB4DateFrom > 0 Then
					pnlc.Credit = balanceB4DateFrom
				Else
					pnlc.Debit = Math.Abs(balanceB4DateFrom)
				End If
				pnlc.Credit = pnlc_credit
				pnlc.Debit = pnlc_debit


				pnlc.AccountNo = AccountNoCalculatedPL
				pnlc.AccTypeCode = Glacctype.CapitalRetainedEarnings
				pnlc.AccType = Glacctype.forCode(ddx, pnlc.AccTypeCode).description
				pnlc.Sorter = Glacctype.forCode(ddx, pnlc.AccTypeCode).sorter
				pnlc.SumCredit = pnlc.Credit
				pnlc.SumDebit = pnlc.Debit
				pnlc.RawCredit = pnlc.Credit
				pnlc.RawDebit = pnlc.Debit
				pnlc.RawSumCredit = pnlc.Credit
				pnlc.RawSumDebit = pnlc.Debit
				pnlc.Calc()
				out.Add(pnlc)

				' In range mode the balance-sheet side is cumulative while profit/loss covers only
				' the range; earlier profit/loss reaches the statement through the calculated row.
				out.AddRange(GLSummary_AsAtDateTo.byType(BalSheeet_ArrayOfExpense.ToArray))
				out.AddRange(GLSummaryForDateRange.byType(profLoss_ArrayOfExpense.ToArray))

				pnlc.AccountNo = AccountNoCalculatedPL - out.Count
			Else
				' Without a date range both sides are cumulative up to DateTo, so no
				' carried-forward row is needed.
				out.AddRange(GLSummary_AsAtDateTo.byType(BalSheeet_ArrayOfExpense.ToArray))
				out.AddRange(GLSummary_AsAtDateTo.byType(profLoss_ArrayOfExpense.ToArray))

			End If

			'HideZeroAccounts


			If HideZeroAccounts Then
				' Only top-level rows are tested; the children of a kept row stay whatever their
				' balance.
				out = (From j In out
					   Where (Not j.SumDebitMinCredit = 0)).ToList

			End If

			out = (From q In out
				   Order By q.Sorter, q.Name).ToList

			totalDebitBS = 0
			totalCreditBS = 0

			' Each row adds its net to one side only: DebitMinCredit goes to the debit total when
			' Debit exceeds Credit, otherwise CreditMinDebit goes to the credit total. So a row
			' with Debit 500 and Credit 200 counts on the debit side alone.
			For Each rowItem In out

				If rowItem.Debit > rowItem.Credit Then
					totalDebitBS += rowItem.DebitMinCredit
				Else
					totalCreditBS += rowItem.CreditMinDebit
				End If

				If LevelsShown >= 2 Then
					For Each c In rowItem.Children
						If c.Debit > c.Credit Then
							totalDebitBS += c.DebitMinCredit
						Else
							totalCreditBS += c.CreditMinDebit
						End If

						If LevelsShown >= 3 Then
							For Each c1 In c.Children
								If c1.Debit > c1.Credit Then
									totalDebitBS += c1.DebitMinCredit
								Else
									totalCreditBS += c1.CreditMinDebit
								End If
							Next
						End If

					Next
				End If

			Next

			' Sorting only reorders children, so doing it after the totals leaves the sums
			' unchanged.
			For Each rowItem In out
				SortChildren(rowItem)
			Next

			Me.Data = out
			DebitTotal = totalDebitBS
			CreditTotal = totalCreditBS

			GenEntries(out)


		End Sub

		Private Sub SortChildren(ByRef row As sGLaccount)

			Dim a = (From c In row.Children
					 Order By c.Sorter, c.Name)

			' Children are replaced by a new BindingList in Sorter, then Name, order, and each
			' child is sorted the same way down every level.
			row.Children = New BindingList(Of sGLaccount)(a.ToList)

			For Each c In row.Children
				SortChildren(c)
			Next


		End Sub


		''' <summary>
		''' Copies a row and all its descendants regardless of LevelsShown; Debit goes to Amount_1
		''' and Credit to Amount_2.
		''' </summary>
		Private Function FromsGLaccount(row As sGLaccount) As StatementEntry

			Dim nrow As New StatementEntry
			nrow.Name = row.Name
			nrow.AccountNo = row.AccountNo
			nrow.Header_1 = "Debit"
			nrow.Amount_1 = row.Debit
			nrow.Header_2 = "Credit"
			nrow.Amount_2 = row.Credit

			For Each c In row.Children
				nrow.Children.Add(FromsGLaccount(c))
			Next

			Return nrow
		End Function

		''' <summary>
		''' Entries is appended to and not cleared, so each Run adds a further set of rows plus one
		''' Total row.
		''' </summary>
		Private Sub GenEntries(source As List(Of sGLaccount))

			For Each row In source
				Me.Entries.Add(FromsGLaccount(row))
			Next

			Dim nn As New StatementEntry
			nn.Name = "Total"
			nn.Header_1 = "Debit"
			nn.Amount_1 = DebitTotal
			nn.Header_2 = "Credit"
			nn.Amount_2 = CreditTotal
			nn.AccountNo = AccountNoTotals
			nn.IsSectionHeader = True
			Me.Entries.Add(nn)

		End Sub

		Public Sub PrintToConsole()
			Dim z As New ConsoleTableBuilder("description", "debit", "credit")
			z.suppressHeader = True
			z.setColumnSettings("description", 50)
			z.setColumnSettings("debit", 10, ConsoleTableBuilder.ConsoleTextColumnAlignment.right, "0.00")
			z.setColumnSettings("credit", 10, ConsoleTableBuilder.ConsoleTextColumnAlignment.right, "0.00")

			z.BeginSection()

			For Each row In Me.Entries
				' A section-header entry, which Run only makes for the Total row, closes the open
				' section and starts a new one after its heading.
				If row.IsSectionHeader Then
					z.EndSection()
					z.Heading(row.Name, row.Amount_1, row.Amount_2)
					z.BeginSection()
				Else
					z.Write(row.Name, row.Amount_1, row.Amount_2)
				End If

				' Only two levels below each entry are printed, each in its own nested section.
				For Each c In row.Children
					z.BeginSection()
					z.Write(c.Name, c.Amount_1, c.Amount_2)
					For Each c1 In c.Children
						z.BeginSection()
						z.Write(c1.Name, c1.Amount_1, c1.Amount_2)
						z.EndSection()
					Next

					z.EndSection()
				Next
			Next

		End Sub

	End Class

End Namespace
