' Shared customer-account routines: batch auto-reconciliation, single-line bad-debt write-offs,
' aged-balance analysis for one customer or all, interest on overdue or credit balances,
' duplicate-customer detection, and a check for reused customer order numbers. AgeAnalysis is the
' core: CalculateInterest calls it for the as-of date and again for each day of the previous
' month. FuzzyFindExisting runs two SQL searches and loads the matched customers. It ranks them
' with CompareMatches and renders them with FuzzyFindResult.GetMatchesString. The only shared
' state is the Progress event, which AutoReconcileAll raises for every customer it processes.
Imports melredor.Queries

Namespace Customer

Public Class DbMasterExtended

    ''' <summary>
    ''' Shared event, so every attached handler sees progress from any AutoReconcileAll call; the
    ''' first argument is a 1-based position and the second is the total count.
    ''' </summary>
    Public Shared Event Progress(mcount As Integer, mmax As Integer)

    ''' <summary>
    ''' Loads every customer whose isautoreconcile property is True and runs AutoAllocate on each in
    ''' turn, reporting progress before each one.
    ''' </summary>
    Public Shared Sub AutoReconcileAll(ddx As MelreDorContext)
        Dim qry = ddx.AllWhereProp(Of Dbmaster)("isautoreconcile", True)
        Dim i = qry.Count
        Dim sc = 0
        For Each mdb In qry
            sc += 1
            ' Raised before the allocation, so (1, 3) means the first of three customers is about
            ' to be processed.
            RaiseEvent Progress(sc, i)
            mdb.AutoAllocate(ddx)
        Next
    End Sub

    ''' <summary>
    ''' Posts a one-line journal against the bad-debt account for the customer. A positive amt
    ''' becomes a credit and a negative amt becomes a debit of its absolute value. The journal is
    ''' then processed and the customer auto-allocated.
    ''' </summary>
    Public Shared Function WriteOffAmount(ddx As MelreDorContext, custno As Integer, amt As Decimal, datum As Date) As Db_Journal

        Dim mdbm = ddx.Load(Of Dbmaster)(custno)

        ' Only magnitudes are compared, not signs: amt 150 with balance -100 throws, while amt -80
        ' with balance 100 passes.
        If Math.Abs(amt) > Math.Abs(mdbm.Balance) Then
            Throw New InvalidBizException("Amount more than customer total")
        End If

        ' All three accounts are validated before the journal is built, so bad configuration
        ' throws before anything is saved.
        ddx.Config.CheckIfIsValidGlAccount("gl.acc.baddebt")
        ddx.Config.CheckIfIsValidGlAccount("gl.acc.vat.input")
        ddx.Config.CheckIfIsValidGlAccount("gl.acc.dbcontrol")

        Dim glacc_baddebt = ddx.Config.getConfigInt("gl.acc.baddebt")
        Dim glacc_vat = ddx.Config.getConfigInt("gl.acc.vat.input")
        Dim glacc_ctrl = ddx.Config.getConfigInt("gl.acc.dbcontrol")

        Dim journal As New Db_Journal
        journal.Init(ddx)

        journal.description = "Auto Removal " & datum.ToString("dd/MM/yyyy")
        journal.jtype = "A"


        ' The customerno on this single detail is what lets the loop after Process find the
        ' customer to auto-allocate.
        Dim d As New Db_Journal_Detail
        d._ddx = ddx
        d.customerno = custno
        d.glaccno = glacc_baddebt
        d.transdate = datum
        If amt > 0 Then
            d.credit = amt
        Else
            d.debit = Math.Abs(amt)
        End If
        d.reference = journal.description
        journal.Details.Add(d)

        ' The header is saved before its details, inside one BeginSave/EndSave pair, and Process
        ' only runs after EndSave, so it works on a stored journal.
        ddx.BeginSave()
        ddx.Save(journal)
        journal.Details.Save(ddx)
        ddx.EndSave()

        journal.Process(ddx)

        ' Each detail loads its customer and auto-allocates it if that customer is set to; with
        ' the one detail built above, that is just custno.
        For Each j In journal.Details
            j.loadCustomer()
            j.Customer.AutoAllocateIfShould(ddx)
        Next
        Return journal

    End Function

    ''' <summary>
    ''' The config value customer.ageanalysis.method chooses the query: "days", "month_calendar" or
    ''' "month"; any other value throws. Month-query rows are copied into customer_age_analysis by
    ''' TransferFrom, so all branches fill LL with the same type. Only the first row is used.
    ''' </summary>
    Public Shared Function AgeAnalysis(ddx As MelreDorContext, custno As Integer, asof As Date, Optional branchno As Integer? = Nothing, Optional DoTotalCurrentAdjustment As Boolean = True) As customer_age_analysis


        Dim r = ddx.Config.getConfigStr("customer.ageanalysis.method", True)


        Dim mrow As customer_age_analysis
        Dim total_due As Decimal


        Dim LL As New MelreDorBindingList(Of melredor.Queries.customer_age_analysis)

        If r = "days" Then
            Dim q = New Queries.customer_age_analysis_qry(ddx, asof)
            q._advanced_mode = True
            q.AddWhere("dbmaster.custno", custno)
            If branchno IsNot Nothing Then
                q.AddWhere("dbmaster.branchno", branchno)
            End If
            q.Run()

            For Each Br In q.List
                LL.Add(Br)
            Next

        ElseIf r = "month_calendar" Then
            Dim q = New Queries.customer_age_analysis_calendar_month_qry(ddx, asof)
            q._advanced_mode = True
            q.AddWhere("dbmaster.custno", custno)
            If branchno IsNot Nothing Then
                q.AddWhere("dbmaster.branchno", branchno)
            End If
            q.Run()
            For Each Br In q.List
                Dim rr As New Queries.customer_age_analysis
                ddx.TransferFrom(rr, Br, ddx)
                LL.Add(rr)
            Next
        ElseIf r = "month" Then
            Dim q = New Queries.customer_age_analysis_month_qry(ddx, asof)
            q._advanced_mode = True
            q.AddWhere("dbmaster.custno", custno)
            If branchno IsNot Nothing Then
                q.AddWhere("dbmaster.branchno", branchno)
            End If
            q.Run()
            For Each Br In q.List
                Dim rr As New Queries.customer_age_analysis
                ddx.TransferFrom(rr, Br, ddx)
                LL.Add(rr)
            Next
        Else
            Throw New Exception("Unknown AgeAnalysisType")
        End If

        ' With no rows, an IsEmpty row carrying only custno and asof is returned, and the
        ' unallocated-credit adjustment below is skipped.
        If LL.Count = 0 Then
            Dim re As New Queries.customer_age_analysis()
            re.custno = custno
            re.asof = asof
            re.IsEmpty = True
            Return re
        Else
            ' Due is the total less the buckets still inside the customer's terms. With b_total
            ' 1000, b_0 300, b_30 200, b_60 500 and terms_days 30, due is 1000-300-200 = 500. With
            ' terms_days 0 nothing is subtracted, and b_180 is never subtracted here.
            mrow = LL.First()
            total_due = 0
            total_due = mrow.b_total

            If mrow.terms_days > 0 Then
                total_due -= mrow.b_0
            End If

            If mrow.terms_days >= 30 Then
                total_due -= mrow.b_30
            End If

            If mrow.terms_days >= 60 Then
                total_due -= mrow.b_60
            End If

            If mrow.terms_days >= 90 Then
                total_due -= mrow.b_90
            End If

            If mrow.terms_days >= 120 Then
                total_due -= mrow.b_120
            End If

            If mrow.terms_days >= 150 Then
                total_due -= mrow.b_150
            End If


            ' A credit balance or one with negative buckets gives a due of 0, never a negative
            ' amount.
            If total_due < 0 Then
                total_due = 0
            End If

            mrow.due = total_due
        End If


        ' Runs after due is set, so the unallocated-credit placement changes b_total or b_0 but
        ' never due. "N" adds to_allocate to the total, "C" takes it off the current bucket, and
        ' "T" or any other value leaves the row as it is.
        If DoTotalCurrentAdjustment Then
            Dim where_unallocated_credit = ddx.Config.getConfigStr("customer.ageanalysis.unallocated_credits_where", True)

            If where_unallocated_credit = "N" Then

                'Removal vs Calendar month :
                mrow.b_total += mrow.to_allocate

            ElseIf where_unallocated_credit = "C" Then
                mrow.b_0 -= mrow.to_allocate
            ElseIf where_unallocated_credit = "T" Then
                'do nothing
            End If
        End If

        Return mrow

    End Function

    ''' <summary>
    ''' Uses the same method selection as AgeAnalysis but without a customer filter, summing every
    ''' row's buckets and to_allocate into one row. It ends with no rows as a zero row carrying
    ''' asof.
    ''' </summary>
    Public Shared Function AgeAnalysisSummary(ddx As MelreDorContext, asof As Date, Optional branchno As Integer? = Nothing) As customer_age_analysis


        Dim r = ddx.Config.getConfigStr("customer.ageanalysis.method", True)

        Dim mx As customer_age_analysis
        Dim total_due As Decimal


        Dim LL As New MelreDorBindingList(Of Queries.customer_age_analysis)

        If r = "days" Then
            Dim q = New Queries.customer_age_analysis_qry(ddx, asof)
            q._advanced_mode = True
            If branchno IsNot Nothing Then
                q.AddWhere("dbmaster.branchno", branchno)
            End If

            q.Run()
            For Each Br In q.List
                LL.Add(Br)
            Next
        ElseIf r = "month_calendar" Then
            Dim q = New Queries.customer_age_analysis_calendar_month_qry(ddx, asof)
            q._advanced_mode = True
            If branchno IsNot Nothing Then
                q.AddWhere("dbmaster.branchno", branchno)
            End If
            q.Run()
            For Each Br In q.List
                Dim rr As New Queries.customer_age_analysis
                ddx.TransferFrom(rr, Br, ddx)
                LL.Add(rr)
            Next
        ElseIf r = "month" Then
            Dim q = New Queries.customer_age_analysis_month_qry(ddx, asof)
            q._advanced_mode = True
            If branchno IsNot Nothing Then
                q.AddWhere("dbmaster.branchno", branchno)
            End If
            q.Run()
            For Each Br In q.List
                Dim rr As New Queries.customer_age_analysis
                ddx.TransferFrom(rr, Br, ddx)
                LL.Add(rr)
            Next
        Else
            Throw New Exception("Unknown AgeAnalysisType")
        End If

        ' Each customer's due follows that customer's own terms, as in AgeAnalysis, and the
        ' summary due is their sum.
        mx = New Queries.customer_age_analysis
        mx.asof = asof


        For Each ar In LL
            mx.b_total += ar.b_total
            mx.b_0 += ar.b_0
            mx.b_30 += ar.b_30
            mx.b_60 += ar.b_60
            mx.b_90 += ar.b_90
            mx.b_120 += ar.b_120
            mx.b_150 += ar.b_150
            mx.b_180 += ar.b_180
            mx.to_allocate += ar.to_allocate

            ' Due is worked out and clamped per customer before summing, so a customer in credit
            ' cannot lower the others' due: customer dues of 400 and -200 give 400, not 200.
            total_due = 0
            total_due = ar.b_total

            If ar.terms_days > 0 Then
                total_due -= ar.b_0
            End If

            If ar.terms_days >= 30 Then
                total_due -= ar.b_30
            End If

            If ar.terms_days >= 60 Then
                total_due -= ar.b_60
            End If

            If ar.terms_days >= 90 Then
                total_due -= ar.b_90
            End If

            If ar.terms_days >= 120 Then
                total_due -= ar.b_120
            End If

            If ar.terms_days >= 150 Then
                total_due -= ar.b_150
            End If

            If total_due < 0 Then
                total_due = 0
            End If

            mx.due += total_due
        Next

        ' Unlike AgeAnalysis there is no flag to turn this off; the placement is applied once, to
        ' the summed totals.
        Dim where_unallocated_credit = ddx.Config.getConfigStr("customer.ageanalysis.unallocated_credits_where", True)

        If where_unallocated_credit = "N" Then
            mx.b_total += mx.to_allocate
        ElseIf where_unallocated_credit = "C" Then
            mx.b_0 -= mx.to_allocate
        ElseIf where_unallocated_credit = "T" Then
        End If

        Return mx

    End Function

    ''' <summary>
    ''' Cuts s to at most len characters, so ("abcdef", 4) gives "abcd"; Nothing passes through
    ''' unchanged.
    ''' </summary>
    Private Shared Function StringLimiter(s As String, len As Integer) As String

        If s Is Nothing Then
            Return s
        End If
        Return s.Substring(0, Math.Min(len, s.Length))

    End Function

    ''' <summary>
    ''' Returns up to five existing customers that look like dbm or contact. Candidates come from a
    ''' case-insensitive search of customer fields and an exact cellno or trimmed case-insensitive
    ''' email search of contact details. They are ranked by fuzzy score, and Found is True only when
    ''' either search returns a customer number.
    ''' </summary>
    Public Shared Function FuzzyFindExisting(ddx As MelreDorContext, dbm As Dbmaster, contact As Dbcontactdetail) As FuzzyFindResult
        Dim res As New FuzzyFindResult
        res.Found = False


        Dim dict = dbm._ToDictionary()

        Dim fldnames As New List(Of String)({"name", "dbcode", "tel", "vatregistration"})


        ' After truncation, wrapping in the two % signs keeps the name parameter at most 150
        ' characters and dbcode at most 20.
        dict("name") = StringLimiter(dict("name"), 148)
        dict("dbcode") = StringLimiter(dict("dbcode"), 18)

        Dim q = "SELECT custno FROM dbmaster"
        Dim w As New List(Of String)
        For Each fldname In fldnames
            ' A blank name or dbcode would become '%%', which LIKE matches against every row, so
            ' those conditions are dropped; tel and vatregistration are always included.
            If (fldname = "name" OrElse fldname = "dbcode") AndAlso String.IsNullOrWhiteSpace(dict(fldname)) Then Continue For
            w.Add(String.Format("lower({0}) LIKE lower(@{0})", fldname))
        Next
        q += " WHERE " & String.Join(" OR ", w)

        ' name and dbcode are wrapped in % for substring matching. tel and vatregistration have no
        ' wildcards, so they match the whole value regardless of case. An empty or null name or
        ' dbcode is left out of the conditions.
        Dim p = New With {.name = String.Format("%{0}%", dict("name")), .dbcode = String.Format("%{0}%", dict("dbcode")), .tel = dict("tel"), .vatregistration = dict("vatregistration")}

        ' The anonymous object's property names supply the @name, @dbcode, @tel and
        ' @vatregistration parameters.
        Dim found_customer_nos = ddx.getSQLScalarValuesInteger(q, p)

        w.Clear()
        q = "SELECT custno FROM Dbcontactdetail"

        w.Add("cellno = @cellno")
        w.Add("lower(trim(emailaddress)) = lower(trim(@emailaddress))")
        q += " WHERE " & String.Join(" OR ", w)

        ' The contact object itself is the parameter source for @cellno and @emailaddress.
        Dim found_contact_custnos = ddx.getSQLScalarValuesInteger(q, contact)

        ' The combined list may hold the same customer number more than once; the IN clause below
        ' still loads each customer only once.
        found_customer_nos.AddRange(found_contact_custnos)

        If found_customer_nos.Count > 0 Then

            Dim q2 = New MelreDorQuery(Of Dbmaster)(ddx)
            q2.AddCustomWhere("custno in (" & String.Join(",", found_customer_nos) & ")")
            q2.Run()

            res.Found = True
            res.Matches = q2.List.asList

            ' Sorting happens before Take(5), so the five highest-scoring customers are kept, not
            ' the first five the query returned.
            res.Sort(ddx, dbm, contact)


            res.Matches = res.Matches.Take(5).ToList()

            res.MatchesString = res.GetMatchesString(ddx)


        End If


        Return res
    End Function
    ''' <summary>
    ''' Result of FuzzyFindExisting; Matches stays Nothing and MatchesString unset when Found is
    ''' False.
    ''' </summary>
    Public Class FuzzyFindResult
        Public Found As Boolean
        Public Matches As List(Of Dbmaster) = Nothing
        Public Property MatchesString As String

        ''' <summary>
        ''' An empty or null value yields nothing at all, so missing fields leave no dangling
        ''' caption.
        ''' </summary>
        Private Function FormatField(cap As String, valu As String) As String
            If String.IsNullOrEmpty(valu) Then
                Return String.Empty
            Else
                Return String.Format("{0}:{1} ", cap, valu)
            End If
        End Function

        Private Function GetMatchString(c As Dbcontactdetail) As String
            Return FormatField("Contact", c.name) & FormatField("Cell", c.cellno) & FormatField("Email", c.emailaddress)
        End Function

        Private Function GetMatchString(m As Dbmaster) As String
            Return FormatField("CustCode", m.dbcode) & FormatField("Name", m.name) & FormatField("Tel", m.tel) & FormatField("VatReg", m.vatregistration)
        End Function

        ''' <summary>
        ''' Builds one line per customer and one per contact, with a "-" marker before the first
        ''' customer and after each customer's block. Each marker is then widened to dashes as long
        ''' as the longest line, so if the longest line is 42 characters every separator is 42
        ''' dashes. Matches must be set before this is called.
        ''' </summary>
        Public Function GetMatchesString(ddx As MelreDorContext) As String
            Dim A As New List(Of String)

            A.Add("-")
            For Each m In Me.Matches
                A.Add(GetMatchString(m))

                m.Contacts.Load(ddx)
                For Each mc In m.Contacts
                    A.Add(GetMatchString(mc))
                Next

                A.Add("-")
            Next
            Dim maxlen = A.Select(Function(x) x.Length).Max
            For i = 0 To A.Count - 1
                Dim s = A.Item(i)
                ' No real line can equal "-", because every field line starts with a caption, so
                ' only markers are replaced; RemoveAt then Insert at the same index keeps the
                ' loop's positions valid.
                If s = "-" Then
                    s = StrDup(maxlen, "-")
                    A.RemoveAt(i)
                    A.Insert(i, s)
                End If
            Next

            Return String.Join(vbNewLine, A.ToArray)
        End Function

        Public Sub Sort(ddx As MelreDorContext, dbm As Dbmaster, contact As Dbcontactdetail)
            Matches.Sort(New CompareMatches(ddx, dbm, contact))
        End Sub

        ''' <summary>
        ''' Orders customers by descending similarity. A score is the sum of MatchPercentage over
        ''' dbcode, name, tel and vatregistration against the new customer. To that is added, for
        ''' every stored contact, the sum over name, cellno and email against the new contact, so
        ''' customers with more contacts can score higher.
        ''' </summary>
        Public Class CompareMatches
            Implements IComparer(Of Dbmaster)

            Dim _ddx As MelreDorContext
            Dim NewMatchCustomer As Dbmaster
            Dim NewMatchContact As Dbcontactdetail

            Dim PerfectScore As Double

            Sub New(ddx As MelreDorContext, dbm As Dbmaster, contact As Dbcontactdetail)
                _ddx = ddx
                NewMatchCustomer = dbm
                NewMatchContact = contact
            End Sub

            ''' <summary>
            ''' A null or empty value becomes String.Empty, so a missing field is compared as an
            ''' empty string; "Acme Ltd" becomes "ACMELTD".
            ''' </summary>
            Private Function NormalizeForMatch(valu As String) As String
                If String.IsNullOrEmpty(valu) Then
                    Return String.Empty
                Else
                    ' Both the stored value and the new customer's or contact's value are
                    ' stripped of spaces and upper-cased.
                    Return valu.Replace(" ", String.Empty).ToUpperInvariant
                End If
            End Function
            Private Function GetMatchScore(a As Dbmaster) As Double
                Dim score As Double
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.dbcode), NormalizeForMatch(NewMatchCustomer.dbcode))
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.name), NormalizeForMatch(NewMatchCustomer.name))
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.tel), NormalizeForMatch(NewMatchCustomer.tel))
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.vatregistration), NormalizeForMatch(NewMatchCustomer.vatregistration))
                Return score
            End Function

            Private Function GetMatchScore(a As Dbcontactdetail) As Double
                Dim score As Double
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.name), NormalizeForMatch(NewMatchContact.name))
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.cellno), NormalizeForMatch(NewMatchContact.cellno))
                score += FuzzyStrings.SimilarityPercentageExtension.MatchPercentage(NormalizeForMatch(a.emailaddress), NormalizeForMatch(NewMatchContact.emailaddress))
                Return score
            End Function

            Public Function Compare(x As Dbmaster, y As Dbmaster) As Integer Implements System.Collections.Generic.IComparer(Of Dbmaster).Compare

                Dim scorex As Double = GetMatchScore(x)
                Dim scorey As Double = GetMatchScore(y)

                ' Contacts are loaded and every score recomputed on each Compare call, so the work
                ' grows with the number of comparisons the sort makes.
                x.Contacts.Load(_ddx)
                For Each c In x.Contacts
                    scorex += GetMatchScore(c)
                Next
                y.Contacts.Load(_ddx)
                For Each c In y.Contacts
                    scorey += GetMatchScore(c)
                Next


                ' Comparing y against x reverses the natural order, putting higher scores first.
                Return scorey.CompareTo(scorex)

            End Function

        End Class

    End Class


    ''' <summary>
    ''' Returns Nothing for a zero balance or when the rounded interest is not positive. A debit
    ''' balance earns one month of interest at rate_neg on its overdue part. A credit balance earns
    ''' daily-accrued interest at rate_pos over the previous calendar month, returned with negated
    ''' amounts.
    ''' </summary>
    Public Shared Function CalculateInterest(ddx As MelreDorContext, custno As Integer, asof As Date) As CalculateInterestResult

        Dim perc_neg = ddx.Config.getConfigDecimal("customer.interest.rate_neg")
        Dim perc_pos = ddx.Config.getConfigDecimal("customer.interest.rate_pos")
        Dim days_override = ddx.Config.getConfigInt("customer.interest.days_override")
        Dim row = AgeAnalysis(ddx, custno, asof)

        ' The override is applied after AgeAnalysis, so row.due still reflects the customer's own
        ' terms while due_amt below uses the override.
        If days_override > 0 Then
            row.terms_days = days_override
        End If


        Dim res As New CalculateInterestResult


        If row.b_total = 0 Then
            Return Nothing
        ElseIf row.b_total > 0 Then

            Dim due_amt As Decimal = 0
            due_amt = row.b_total
            ' Unlike AgeAnalysis, this also subtracts b_180 when terms reach 180 days, and due_amt
            ' is not clamped at zero.
            If row.terms_days > 0 Then
                due_amt -= row.b_0
            End If
            If row.terms_days >= 30 Then
                due_amt -= row.b_30
            End If
            If row.terms_days >= 60 Then
                due_amt -= row.b_60
            End If
            If row.terms_days >= 90 Then
                due_amt -= row.b_90
            End If
            If row.terms_days >= 120 Then
                due_amt -= row.b_120
            End If
            If row.terms_days >= 150 Then
                due_amt -= row.b_150
            End If
            If row.terms_days >= 180 Then
                due_amt -= row.b_180
            End If

            ' Annual rate spread over twelve months: due 1200 at perc_neg 24 gives 1200*24/100/12
            ' = 24.00.
            Dim interest_amt As Decimal = due_amt * perc_neg / 100 / 12

            interest_amt = AppCore.Utils.SmartRound(interest_amt, 2)

            If interest_amt > 0 Then
                res.amount = due_amt
                res.interest_perc = perc_neg
                res.amt_interest = interest_amt
                res.ageanalysisrow = row

                Return res
            Else
                Return Nothing
            End If
        Else

            Dim due_amt, interest_amt_for_the_month, interest_total As Decimal
            Dim positive_days, numdays_in_month As Integer
            ' For an as-of date in January, Month - 1 is 0 and DateSerial rolls back to December
            ' of the previous year.
            Dim thismonth = DateSerial(asof.Year, asof.Month - 1, 1)
            numdays_in_month = Date.DaysInMonth(thismonth.Year, thismonth.Month)

            ' Runs one full AgeAnalysis per day of that month. Each day in credit accrues a daily
            ' share of one month's interest: a 3000 credit at perc_pos 12 in a 30-day month is
            ' 3000*12/100/12/30 = 1.00 a day, so 30.00 if in credit every day.
            For i = 1 To numdays_in_month

                Dim ar = AgeAnalysis(ddx, custno, New Date(thismonth.Year, thismonth.Month, i))

                If ar.b_total < 0 Then
                    interest_amt_for_the_month = ((Math.Abs(ar.b_total) * perc_pos / 100) / 12)
                    interest_amt_for_the_month = interest_amt_for_the_month / numdays_in_month

                    interest_total += interest_amt_for_the_month

                    positive_days += 1
                End If

            Next


            ' The reported amount is the balance as at asof, not the daily balances interest was
            ' accrued on; both amounts are negated to mark the credit side.
            due_amt = Math.Abs(row.b_total)

            interest_total = AppCore.Utils.SmartRound(interest_total, 2)
            If interest_total > 0 Then
                res.amount = due_amt * -1
                res.interest_perc = perc_pos
                res.amt_interest = interest_total * -1
                res.ageanalysisrow = row

                res.days_positive = positive_days

                Return res
            Else
                Return Nothing
            End If
        End If

    End Function
    ''' <summary>
    ''' Filled only by CalculateInterest; days_positive is set only for credit balances and counts
    ''' the days of the month spent in credit.
    ''' </summary>
    Public Class CalculateInterestResult
        Public amt_interest As Decimal
        Public interest_perc As Decimal
        Public amount As Decimal
        Public ageanalysisrow As Queries.customer_age_analysis
        Public days_positive As Integer

    End Class

    ''' <summary>
    ''' Counts days from datum to the statement date for refdate and maps them to a bucket start: 30
    ''' days gives 0, 45 gives 30, 181 gives 180. A datum after the statement date gives a negative
    ''' count and falls in bucket 0.
    ''' </summary>
    Public Shared Function DateToAge(ddx As MelreDorContext, datum As Date, refdate As Date) As Integer
        DateToAge = 0
        Dim numdays = 0

        Dim stmtdate = Dbmaster.DefaultStatementDate(ddx, refdate)

        numdays = DateDiff(DateInterval.Day, datum, stmtdate)

        DateToAge = 0
        Select Case numdays
            Case <= 30
                DateToAge = 0
            Case <= 60
                DateToAge = 30
            Case <= 90
                DateToAge = 60
            Case <= 120
                DateToAge = 90
            Case <= 150
                DateToAge = 120
            Case <= 180
                DateToAge = 150
            Case > 180
                DateToAge = 180
        End Select

    End Function

    ''' <summary>
    ''' Looks for the same customer's order number, trimmed and case-insensitive, on invoices,
    ''' quotes and sales orders. A blank orderno is reported as unused. The quote or sales order
    ''' passed in is ignored when it is the lowest matching number returned for its table.
    ''' </summary>
    Public Shared Function OrderNumberHasBeenUsed(ddx As MelreDorContext, custno As Integer, orderno As String, Optional quoteno As Integer? = Nothing, Optional salesorderno As Integer? = Nothing) As OrderNumberHasBeenUsedResult
        Dim res As New OrderNumberHasBeenUsedResult
        res.HasBeenUsed = False

        If String.IsNullOrWhiteSpace(orderno) Then
            Return res
        End If

        Dim S = ddx.getSQLvalues("select count(*) as rc,min(invoiceno) as invoiceno from INV_INVOICE where custno = @custno AND orderno is not null  AND trim(lower(orderno)) = trim(lower(@orderno))", New With {custno, orderno})

        If S.Count > 0 Then
            Dim sd = S(0)
            res.HasBeenUsed = Convert.ToInt32(sd("rc")) > 0
            res.InvoiceNo = sd("invoiceno")

        End If


        S = ddx.getSQLvalues("select count(*) as rc,min(quoteno) as quoteno from QUOTE where custno = @custno AND orderno is not null  AND trim(lower(orderno)) = trim(lower(@orderno))", New With {custno, orderno})

        If S.Count > 0 Then
            Dim sd = S(0)
            res.QuoteNo = sd("quoteno")
            ' When the lowest matching quote is the one being checked, QuoteNo is cleared and this
            ' table does not set HasBeenUsed.
            If res.QuoteNo IsNot Nothing AndAlso quoteno IsNot Nothing Then
                If res.QuoteNo.Value = quoteno.Value Then
                    res.QuoteNo = Nothing
                    GoTo lbl1
                End If
            End If
            ' Or keeps an earlier invoice hit true, so any table with a match marks the number as
            ' used.
            res.HasBeenUsed = Convert.ToInt32(sd("rc")) > 0 Or res.HasBeenUsed
        End If

lbl1:


        S = ddx.getSQLvalues("select count(*) as rc,min(salesorderno) as salesorderno from QU_SALES_ORDER where customerno = @custno AND customer_orderno is not null  AND trim(lower(customer_orderno)) = trim(lower(@orderno))", New With {custno, orderno})

        If S.Count > 0 Then
            Dim sd = S(0)
            res.SalesOrderno = sd("salesorderno")

            If res.SalesOrderno IsNot Nothing AndAlso salesorderno IsNot Nothing Then
                If res.SalesOrderno.Value = salesorderno.Value Then
                    res.SalesOrderno = Nothing
                    GoTo lbl2
                End If
            End If
            res.HasBeenUsed = Convert.ToInt32(sd("rc")) > 0 Or res.HasBeenUsed

        End If
lbl2:
        Return res
    End Function

    Public Class OrderNumberHasBeenUsedResult
        Public Property HasBeenUsed As Boolean
        Public Property InvoiceNo As Integer? = Nothing
        Public Property SalesOrderno As Integer? = Nothing
        Public Property QuoteNo As Integer? = Nothing

        ''' <summary>
        ''' Reports in priority order: invoice, then sales order, then quote, falling back to "In
        ''' Use" when used but no number is set.
        ''' </summary>
        Public Function GetInUseMessage() As String

            If Not HasBeenUsed Then
                Return "Not Used"
            ElseIf InvoiceNo IsNot Nothing Then
                Return String.Format("Customer Order Number Already Used On Invoice {0}", InvoiceNo)
            ElseIf SalesOrderno IsNot Nothing Then
                Return String.Format("Customer Order Number Already Used On Sales Order {0}", SalesOrderno)
            ElseIf QuoteNo IsNot Nothing Then
                Return String.Format("Customer Order Number Already Used On Quote {0}", QuoteNo)
            End If

            Return "In Use"

        End Function
    End Class

End Class

End Namespace
