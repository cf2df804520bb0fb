' Represents one dated loan posting: signed principal, interest and fee amounts plus the resulting
' payment. It keeps the payment amount in step with those amounts whenever another property
' changes. Calculate derives interest and principal from the parent loan's rate, term and earlier
' entries, then recomputes the payment. IsValid requires the stored payment to match that
' derivation. propGl_Loan_Detail is the loan-keyed list that holds these rows.
Namespace GL
Public Class Gl_Loan_Detail
    Inherits DD.GL.Gl_Loan_Detail
    Implements IDetailObject(Of Gl_Loan)


    Public Sub setParent(ob As Gl_Loan) Implements IDetailObject(Of Gl_Loan).setParent
        setLoan(ob)
    End Sub

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        datum = Date.Today
    End Sub

    ''' <summary>
    ''' Fails on a zero payment, or on a payment that differs from principal minus interest minus
    ''' the tax-inclusive fee.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If payment_amount = 0 Then
            SetColumnError("payment_amount", "Zero Payment Amount")
            Return False
        End If


        If payment_amount <> PaymentAmtCalculated() Then
            SetColumnError("payment_amount", "Payment amount does equal other amounts")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Example: principal -1000, interest 10 and no fee give a payment of -1010.
    ''' </summary>
    Public Function PaymentAmtCalculated() As Decimal
        Return principal_amount - interest_amount - fee_amount_incl
    End Function

    ''' <summary>
    ''' Uses the parent loan's fee tax type. With no loan or no tax number, the raw fee_amount is
    ''' both read and stored.
    ''' </summary>
    Public Property fee_amount_incl As Decimal
        Get
            If Loan IsNot Nothing Then
                If Loan.fee_vatno.HasValue Then
                    Return Loan.Fee_Vat.InclusiveFromExclusive(fee_amount, True, 2)

                End If

            End If
            Return fee_amount

        End Get
        Set(value As Decimal)
            If Loan IsNot Nothing Then
                If Loan.fee_vatno.HasValue Then
                    fee_amount = Loan.Fee_Vat.ExclusiveFromInclusive(value, True, 2)
                    Exit Property
                End If
            End If
            fee_amount = value
        End Set
    End Property

    ''' <summary>
    ''' Stamps the current user and time before saving. Any failure, such as a missing context,
    ''' leaves the stamps unchanged.
    ''' </summary>
    Private Sub Gl_Loan_Detail_ModifiedBeforeSave() Handles MyClass.ModifiedBeforeSave
        Try
            edit_userno = _ddx.ActiveUserNo
            edit_datetime = Date.Now
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Any property change other than payment_amount recomputes the payment. Skipping
    ''' payment_amount stops the handler from re-triggering on its own assignment.
    ''' </summary>
    Private Sub Gl_Loan_Detail_PropertyChanged(sender As Object, e As Global.System.ComponentModel.PropertyChangedEventArgs) Handles MyClass.PropertyChanged
        If e.PropertyName <> "payment_amount" Then
            payment_amount = PaymentAmtCalculated()
        End If
    End Sub


    Public Sub Calculate()
        Dim interest As Decimal = 0

        Dim dt As Date = datum
        Dim last_int_dt As Date
        Dim recalc_payment_amt As Decimal

        ' numMonths counts the months from this post's date to the loan's end, which is begin_date
        ' plus term_months.
        Dim numMonths As Integer = AppCore.Utils.DateDiffInMonths(dt, Loan.begin_date.Value.AddMonths(Loan.term_months))

        ' Example: a rate of 12 gives a monthly factor of 0.01 and a daily factor of 0.12/365.
        Dim monthly_interest As Decimal = (Convert.ToDouble(Loan.interest_rate_pa) / 100.0) / 12
        Dim daily_interest As Decimal = (Convert.ToDouble(Loan.interest_rate_pa) / 100.0) / 365

        Dim last_int As Gl_Loan_Detail = Loan.LastEntryInterestBefore(Me)

        Dim dt1 As Date = datum.Value

        ' The interest period starts at the last interest-bearing entry. Failing that, it starts
        ' at the first listed detail, and failing that, at this post's own date.
        If last_int Is Nothing Then
            If Loan.Details.Count > 0 Then
                last_int_dt = Loan.Details(0).datum
            Else
                last_int_dt = datum.Value
            End If
        Else
            last_int_dt = last_int.datum.Value
        End If

        Dim ts As TimeSpan = dt1 - last_int_dt

        ' A zero-day period, such as a first post, charges one full month on the whole balance.
        ' Otherwise interest accrues day by day on the balance dated before each day.
        If ts.TotalDays = 0 Then
            interest = Loan.Balance * monthly_interest
        Else
            Dim dd As Date = last_int_dt
            While dd < dt1
                Dim principal As Decimal = Loan.BalanceBeforeDate(dd, Me)
                interest += principal * daily_interest

                dd = dd.AddDays(1)
            End While
        End If

        recalc_payment_amt = 0
        ' Interest-only loans pay just the interest. Amortising loans use Pmt, which returns a
        ' negative payment for a positive balance. In the final month the loan pays off balance
        ' plus interest, or zeroes both when the balance is already zero.
        If Loan.is_interest_only Then
            recalc_payment_amt = interest * -1
        Else
            Dim balance As Decimal = Loan.Balance
            If numMonths > 1 Then
                recalc_payment_amt = Pmt(monthly_interest, numMonths, balance)
            Else
                If balance = 0 Then
                    recalc_payment_amt = 0
                    interest = 0
                Else
                    recalc_payment_amt = (balance + interest) * -1
                End If
            End If
        End If

        ' Principal is the payment with interest removed. Example: a final-month balance of 1000
        ' and interest of 10 give a payment of -1010 and a principal of -1000.
        principal_amount = AppCore.Utils.SmartRound(recalc_payment_amt + interest, 2)
        interest_amount = AppCore.Utils.SmartRound(interest, 2)
        payment_amount = PaymentAmtCalculated()

    End Sub

    ''' <summary>
    ''' Returns an empty string when there is no context or no recorded editor.
    ''' </summary>
    Public ReadOnly Property EditUserName As String
        Get
            If _ddx Is Nothing Then Return ""
            If Not edit_userno.HasValue Then Return ""
            Return Edit_User.DisplayName
        End Get
    End Property

End Class


''' <summary>
''' Loads a loan's details by the loanno key, ordered by loandetailno ascending.
''' </summary>
Public Class propGl_Loan_Detail
    Inherits MelreDorDetailBindingList(Of Gl_Loan, Gl_Loan_Detail)

    Public Sub New(master As Gl_Loan)
        MyBase.New("loanno", master, "loandetailno asc")
    End Sub


End Class
End Namespace
