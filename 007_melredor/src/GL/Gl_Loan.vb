' Holds a loan and its schedule of signed detail postings, and turns each posting into a
' general-ledger adjustment journal. Init sets the defaults and starts an empty detail list.
' GenerateNextPost proposes the next dated posting and lets the detail compute its own amounts,
' using the balance and interest helpers here. ProcessPost validates the posting and the loan,
' writes balanced journal lines to the configured accounts and processes the journal. It then
' stores the posting with the journal's audit number. The loan's balance is the sum of the
' principal_amount values on its details, so repayments are negative principal.
Namespace GL
Public Class Gl_Loan
    Inherits DD.GL.Gl_Loan

    ''' <summary>
    ''' Detail list bound to this loan. The detail calculations read it back through Balance,
    ''' BalanceBeforeDate and LastEntryInterestBefore.
    ''' </summary>
    Public WithEvents Details As New propGl_Loan_Detail(Me)

    ''' <summary>
    ''' The fee tax type defaults to the tax system's not-applicable code, so fee_amount_incl
    ''' converts through that code until the user changes it.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        begin_date = Date.Today
        fee_vatno = ddx.DefaultTaxSystem.NotApplicable().vatno
        is_interest_only = False
        Details.NewMaster()
    End Sub


    ''' <summary>
    ''' Sums principal across all details, including any posting already added to Details.
    ''' </summary>
    Public Function Balance() As Decimal
        Dim total As Decimal = 0
        For Each ctl As Gl_Loan_Detail In Details
            total += ctl.principal_amount
        Next
        Return total
    End Function

    ''' <summary>
    ''' Counts only entries dated strictly before dt and leaves out source. Calculate calls it once
    ''' per day so that interest accrues on the balance as it stood that day.
    ''' </summary>
    Public Function BalanceBeforeDate(dt As Date, source As Gl_Loan_Detail) As Decimal
        Dim total As Decimal = 0
        For Each ctl As Gl_Loan_Detail In Details
            If ctl.datum < dt AndAlso ctl IsNot source Then
                total += ctl.principal_amount
            End If
        Next
        Return total
    End Function

    ''' <summary>
    ''' Unlike BalanceBeforeDate, this includes entries on the same date as source.
    ''' </summary>
    Public Function BalanceBefore(source As Gl_Loan_Detail) As Decimal
        Dim total As Decimal = 0
        For Each ctl As Gl_Loan_Detail In Details
            If ctl.datum <= source.datum AndAlso ctl IsNot source Then
                total += ctl.principal_amount
            End If
        Next
        Return total
    End Function

    ''' <summary>
    ''' Returns the latest-dated entry with nonzero interest on or before source's date, excluding
    ''' source itself. It returns Nothing if there is none. When dates tie, the first entry in list
    ''' order is kept, because a later one must be strictly newer to replace it.
    ''' </summary>
    Public Function LastEntryInterestBefore(source As Gl_Loan_Detail) As Gl_Loan_Detail
        Dim ml As Gl_Loan_Detail = Nothing
        For Each ctl As Gl_Loan_Detail In Details
            If ctl.datum <= source.datum AndAlso ctl IsNot source Then
                If ctl.interest_amount<>0 Then
                    If ml IsNot Nothing Then
                        If ctl.datum <= ml.datum Then
                            Continue For
                        End If
                    End If

                    ml = ctl
                End If
            End If
        Next
        Return ml
    End Function

    ''' <summary>
    ''' With a fee tax number, the inclusive value is derived from the exclusive fee_amount and
    ''' rounded to 2 decimals. Setting it stores the back-converted exclusive figure. Without a tax
    ''' number, the two values are the same.
    ''' </summary>
    Public Property fee_amount_incl As Decimal
        Get
            If fee_vatno.HasValue Then
                Return Fee_Vat.InclusiveFromExclusive(fee_amount, True, 2)
            Else
                Return fee_amount
            End If
        End Get
        Set(value As Decimal)
            If fee_vatno.HasValue Then
                fee_amount = Fee_Vat.ExclusiveFromInclusive(value, True, 2)
            Else
                fee_amount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date rule: with one existing entry, the new post takes that entry's date. With none, it
    ''' takes the first of the current month. Otherwise it takes the first of the month after the
    ''' latest entry, so a latest entry mid-month yields the first day of the following month.
    ''' </summary>
    Public Function GenerateNextPost() As Gl_Loan_Detail
        Dim ob As New Gl_Loan_Detail
        ob.setLoan(Me)

        If Details.Count = 1 Then
            ob.datum = Details(0).datum
        Else
            Dim dt As Date = Date.MinValue
            For Each ctl As Gl_Loan_Detail In Details
                If ctl.datum > dt Then dt = ctl.datum
            Next

            If dt = Date.MinValue Then
                dt = Date.Today
            Else

                dt = AppCore.Utils.DateFirstDayOfMonth(dt)
                dt = dt.AddMonths(1)
            End If

            ob.datum = AppCore.Utils.DateFirstDayOfMonth(dt)
        End If

        ' Only a positive loan fee is carried onto the new post. Calculate must run after the date
        ' and fee are set, because it reads both.
        If fee_amount > 0 Then
            ob.fee_amount = fee_amount
        End If
        ob.Calculate()


        Return ob
    End Function

    ''' <summary>
    ''' Checks stop at the first failure, so at most one column error is set per call. A fee account
    ''' is required only when a fee is set.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If Not begin_date.HasValue Then
            SetColumnError("begin_date", "Begin Date Required")
            Return False
        End If

        If interest_rate_pa = 0 Then
            SetColumnError("interest_rate_pa", "Interest Rate Required")
            Return False
        End If

        If term_months = 0 Then
            SetColumnError("term_months", "Loan Term Required")
            Return False
        End If

        If Not payment_accountno.HasValue Then
            SetColumnError("payment_accountno", "Payment Account Required")
            Return False
        End If

        If Not loan_accountno.HasValue Then
            SetColumnError("loan_accountno", "Loan Account Required")
            Return False
        End If

        If fee_amount <> 0 Then
            If Not fee_accountno.HasValue Then
                SetColumnError("fee_accountno", "Fee Account Required")
                Return False
            End If
        End If

        If Not interest_accountno.HasValue Then
            SetColumnError("interest_accountno", "Interest Account Required")
            Return False
        End If


        Return True
    End Function
    ''' <summary>
    ''' Validates the posting, then the loan, and throws with the first error text before anything
    ''' is written.
    ''' </summary>
    Public Sub ProcessPost(ddx As MelreDorContext, p As Gl_Loan_Detail)
        If Not p.IsValid Then
            Throw New InvalidBizException(p.Error)
        End If
        If Not IsValid() Then
            Throw New InvalidBizException([Error])
        End If

        ' Every line except the fee charge uses the not-applicable tax type. The fee charge uses
        ' the loan's fee_vatno.
        Dim vattype As Integer = ddx.DefaultTaxSystem.NotApplicable().vatno

        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        aj.description = String.Format("Interest {0}", p.datum)

        p.setLoan(Me)


        ' Interest charge: debit the interest account and credit the loan account. For negative
        ' interest the sides swap.
        If p.interest_amount <> 0 Then
            With aj.addLine()
                .description = "Interest Charged"
                .gldate = p.datum
                .glaccno = interest_accountno

                If p.interest_amount > 0 Then
                    .debit = Math.Abs(p.interest_amount)
                Else
                    .credit = Math.Abs(p.interest_amount)
                End If
                .seq = 1
                .vattypeno = vattype

            End With

            With aj.addLine()
                .description = "Interest Charged"
                .gldate = p.datum
                .glaccno = loan_accountno

                If p.interest_amount > 0 Then
                    .credit = Math.Abs(p.interest_amount)
                Else
                    .debit = Math.Abs(p.interest_amount)
                End If
                .seq = 1
                .vattypeno = vattype

            End With
        End If

        ' Fee charge: the fee account is debited the tax-inclusive amount, while the loan account
        ' is credited the exclusive amount.
        If p.fee_amount > 0 Then
            With aj.addLine()
                .description = "Fee Charged"
                .gldate = p.datum
                .glaccno = fee_accountno
                .vattypeno = fee_vatno
                If p.fee_amount > 0 Then
                    .debit = Math.Abs(p.fee_amount_incl)
                Else
                    .credit = Math.Abs(p.fee_amount_incl)
                End If
                .seq = 1

            End With

            With aj.addLine()
                .description = "Fee Charged"
                .gldate = p.datum
                .glaccno = loan_accountno

                If p.fee_amount > 0 Then
                    .credit = Math.Abs(p.fee_amount)
                Else
                    .debit = Math.Abs(p.fee_amount)
                End If
                .seq = 1
                .vattypeno = vattype
            End With
        End If

        ' Interest and fee payments are then debited back to the loan account, mirroring the
        ' charge credits above.
        If p.interest_amount <> 0 Then
            With aj.addLine()
                .description = "Interest Payment"
                .gldate = p.datum
                .glaccno = loan_accountno

                If p.interest_amount > 0 Then
                    .debit = Math.Abs(p.interest_amount)
                Else
                    .credit = Math.Abs(p.interest_amount)
                End If
                .seq = 1
                .vattypeno = vattype
            End With
        End If

        If p.fee_amount > 0 Then
            With aj.addLine()
                .description = "Fee Payment"
                .gldate = p.datum
                .glaccno = loan_accountno

                If p.fee_amount > 0 Then
                    .debit = Math.Abs(p.fee_amount)
                Else
                    .credit = Math.Abs(p.fee_amount)
                End If
                .seq = 1
                .vattypeno = vattype
            End With
        End If

        ' Positive principal is credited to the loan account and negative principal is debited.
        If p.principal_amount <> 0 Then
            With aj.addLine()
                .description = "Principal Payment"
                .gldate = p.datum
                .glaccno = loan_accountno

                If p.principal_amount > 0 Then
                    .credit = Math.Abs(p.principal_amount)
                Else
                    .debit = Math.Abs(p.principal_amount)
                End If
                .seq = 1
                .vattypeno = vattype
            End With
        End If

        ' The payment line is always added, so the journal has at least one line when Detail(0) is
        ' read below.
        With aj.addLine()
            .description = "Payment"
            .gldate = p.datum
            .glaccno = payment_accountno

            If p.payment_amount > 0 Then
                .debit = Math.Abs(p.payment_amount)
            Else
                .credit = Math.Abs(p.payment_amount)
            End If
            .seq = 1
            .vattypeno = vattype
        End With
        ' Order matters: the header is saved before its lines. Process runs before the audit
        ' number is read, because that number is taken from the first processed line. Only then is
        ' the posting added and saved with the loan.
        ddx.Save(aj)
        aj.Detail.Save(ddx)
        aj.Process(ddx)
        p.auditno = aj.Detail(0).auditno
        Details.Add(p)
        ddx.Save(Me)
        Details.Save(ddx)
    End Sub
End Class

End Namespace
