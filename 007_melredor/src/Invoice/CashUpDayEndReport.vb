' Builds a day-end cash-up report for one branch and date. It reads every cashup record for that
' pair, adds each cashup's till transactions into per-till system totals and payout lists, and
' adds its counted till records into counted totals. Entries are found by linear search on till
' number, so each till gets one entry across all cashups of the day. Afterwards each system total
' is linked to the counted total with the same till number, and the nested classes derive
' expected-versus-counted differences from that link.
Namespace Invoice
Public Class CashUpDayEndReport


    Public Property SystemTotals As New List(Of SystemTotal)
    Public Property CountedTotals As New List(Of CountedTotal)

    Public Property PayoutsPerTills As New List(Of PayoutsPerTill)

    ''' <summary>
    ''' All work happens here, so the lists and properties are fully populated once construction
    ''' returns. Each cashup triggers two more queries, and each sale transaction triggers two SQL
    ''' lookups.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext, branchno As Integer, datum As Date)
        Me.branchno = branchno
        Me.datum = datum

        Dim branch As melredor.Common.C_Branches = ddx.Load(Of melredor.Common.C_Branches)(branchno)
        Me.BranchName = branch.branch_name

        Dim dtom = New MelreDorQuery(Of Inv_Cashup_Main)(ddx)
        dtom.AddWhere("branchno", branchno)
        dtom.AddWhere("datum", datum)
        dtom.Run()


        ' Maps till number to description. Every later lookup indexes this dictionary directly, so
        ' a transaction or count for a till missing from Inv_Tillno throws KeyNotFoundException.
        Dim b = ddx.All(Of Inv_Tillno)() : Dim tills As New Dictionary(Of Integer, String)
        For Each c In b
            tills(c.tillno) = c.till_description
        Next

        ' The normal output VAT rate, used only to turn the stored discount into a VAT-inclusive
        ' figure.
        Dim vat As Common.C_Vattable = Common.C_Vattable.NormalOutput(ddx)
        For Each ctm In dtom.List

            Dim dt = New MelreDorQuery(Of Inv_Till_Transaction)(ddx)
            dt.AddWhere("cashupno", ctm.cashupno)
            dt.Run()

            For Each a In dt.List

                ' Find-or-create: the first transaction seen for a till creates its SystemTotal,
                ' and later transactions for that till, from any cashup, add to the same object.
                Dim systillTotal As SystemTotal = Nothing
                For Each c In SystemTotals
                    If c.tillno = a.tillno Then
                        systillTotal = c : Exit For
                    End If
                Next
                If systillTotal Is Nothing Then
                    systillTotal = New SystemTotal
                    systillTotal.tillno = a.tillno
                    systillTotal.till_description = tills(a.tillno)
                    SystemTotals.Add(systillTotal)
                End If

                systillTotal.tillno = a.tillno
                ' The invoice, credit note, payment and payout checks are independent Ifs, so one
                ' transaction can add to several groups if several fields are set.
                If a.invoiceno IsNot Nothing Then
                    ' A Sale !
                    systillTotal.SystemSalesCash = CDec(systillTotal.SystemSalesCash) + a.amount_cash
                    systillTotal.SystemSalesCard = CDec(systillTotal.SystemSalesCard) + CDec(a.amount_debitcard) + CDec(a.amount_creditcard)

                    Dim invoiceno = New With {.invoiceno = a.invoiceno}
                    ' A missing invoice row gives 0. The discount is grossed up by VAT and rounded
                    ' to 2 places before it is added.
                    Dim discount As Decimal = ddx.getSQLvalueDecimal("SELECT TOTAL_DISCOUNT_AMT FROM INV_INVOICE where invoiceno = @invoiceno", invoiceno).GetValueOrDefault()
                    systillTotal.DiscountTotal = CDec(systillTotal.DiscountTotal) + vat.InclusiveFromExclusive(discount, True, 2)

                    ' The sum of inclusive totals on returned lines is negated, so returns stored
                    ' as negative amounts build a positive RefundTotal. A null sum counts as zero.
                    systillTotal.RefundTotal = systillTotal.RefundTotal + (-1 * ddx.getSQLvalueDecimal("select sum(LINETOTAL_INC) from INV_INVOICE_DETAIL where IS_RETURN = 1 AND invoiceno = @invoiceno", invoiceno).GetValueOrDefault())
                End If
                ' Credit note amounts go into the same sales fields as invoices, so they lower
                ' sales only when they are stored with a negative sign.
                If a.creditnoteno IsNot Nothing Then
                    ' A refund !
                    systillTotal.SystemSalesCash = CDec(systillTotal.SystemSalesCash) + a.amount_cash
                    systillTotal.SystemSalesCard = CDec(systillTotal.SystemSalesCard) + CDec(a.amount_debitcard) + CDec(a.amount_creditcard)
                End If

                If a.dbpaymentno IsNot Nothing Then
                    ' A customer payment !
                    If a.amount_cash >= 0 Then
                        systillTotal.CustomerPaymentsCash = CDec(systillTotal.CustomerPaymentsCash) + a.amount_cash
                    Else
                        systillTotal.CustomerRefundCash = CDec(systillTotal.CustomerRefundCash) + (CDec(a.amount_cash) * -1)
                    End If

                    systillTotal.CustomerPaymentsCard = CDec(systillTotal.CustomerPaymentsCard) + CDec(a.amount_debitcard) + CDec(a.amount_creditcard)
                End If

                ' Payouts are sign-flipped. For example, amount_payout -20 adds 20 to
                ' SystemPayouts and records a PayoutDetail of 20.
                If a.amount_payout <> 0 Then
                    ' A payout
                    systillTotal.SystemPayouts = CDec(systillTotal.SystemPayouts) + (CDec(a.amount_payout) * -1)

                    Dim ptill As PayoutsPerTill = Nothing
                    For Each c In PayoutsPerTills
                        If c.tillno = a.tillno Then
                            ptill = c : Exit For
                        End If
                    Next
                    If ptill Is Nothing Then
                        ptill = New PayoutsPerTill()
                        ptill.tillno = a.tillno
                        ptill.till_description = tills(a.tillno)
                        PayoutsPerTills.Add(ptill)
                    End If
                    Dim pdeet As New PayoutDetail() With {.Amount = CDec(a.amount_payout) * -1, .Reason = a.note}
                    ptill.Breakdown.Add(pdeet)
                End If

            Next

            ' Now cashup tills
            Dim dtt = New MelreDorQuery(Of Inv_Cashup_Till)(ddx)
            dtt.AddWhere("cashup_no", ctm.cashupno)
            dtt.Run()

            For Each a In dtt.List : Dim ofta As Inv_Cashup_Till = a

                Dim counTill As CountedTotal = Nothing
                ' A count matches an existing entry either by till number or by an identical
                ' combined till list. SequenceEqual is order-sensitive, so the same tills in a
                ' different order make a new entry.
                For Each c In Me.CountedTotals
                    If c.tillno = ofta.tillno Then
                        counTill = c : Exit For
                    ElseIf c.combined_tillnos.SequenceEqual(ofta.GetTillNos) Then
                        ' Just only count it the once
                        counTill = c : Exit For
                    End If
                Next
                ' A record with no single till number becomes a combined entry. Its tillno stays
                ' at the default 0, so the final linking by till number does not attach it to the
                ' tills it covers.
                If counTill Is Nothing Then
                    counTill = New CountedTotal()
                    If ofta.tillno IsNot Nothing Then
                        counTill.tillno = ofta.tillno
                        counTill.till_description = tills(ofta.tillno)
                    Else
                        counTill.combined_tillnos = ofta.GetTillNos
                        counTill.till_description = String.Format("Combined {0}", ofta.TillNos)
                    End If
                    CountedTotals.Add(counTill)
                End If

                ' The start float is removed from counted cash. For example, 1,500 counted with a
                ' 500 float adds 1,000.
                counTill.Cash = CDec(counTill.Cash) + (ofta.amount_cash - CDec(ofta.float_start))
                counTill.Card = CDec(counTill.Card) + CDec(ofta.amount_debitcard) + CDec(ofta.amount_creditcard)
                counTill.Payout = CDec(counTill.Payout) + CDec(ofta.amount_payout)

            Next

        Next

        ' A system total with no matching count keeps the empty CountedTotal created with it, so
        ' its differences compare against zero.
        For Each a In SystemTotals
            For Each ct In CountedTotals
                If a.tillno = ct.tillno Then
                    a.CountedTotal = ct : Exit For
                End If
            Next
        Next

    End Sub

    Public Property branchno As Integer
    Public Property BranchName As String
    Public Property datum As Date

    ''' <summary>
    ''' Expected figures for one till, summed from the day's transactions.
    ''' </summary>
    Public Class SystemTotal
        Public Property tillno As Integer
        Public ReadOnly Property tillno_NiceID As String
            Get
                Return Me.tillno.ToString
            End Get
        End Property
        Public Property till_description As String
        Public ReadOnly Property SalesCashAndCards As Decimal
            Get
                Return SystemSalesCash + SystemSalesCard
            End Get
        End Property
        Public Property CustomerRefundCash As Decimal
        Public Property CustomerPaymentsCash As Decimal
        Public Property CustomerPaymentsCard As Decimal
        Public Property SystemSalesCash As Decimal
        Public Property SystemSalesCard As Decimal
        Public Property SystemPayouts As Decimal

        Public ReadOnly Property SystemTotalCashAndCards As Decimal
            Get
                ' Payouts are not included, unlike the counted Total.
                Return Me.SalesCashAndCards + CustomerPaymentsCard + CustomerPaymentsCash - CustomerRefundCash
            End Get
        End Property

        Public ReadOnly Property SystemTotalCash As Decimal
            Get
                Return SystemSalesCash + CustomerPaymentsCash - CustomerRefundCash
            End Get
        End Property

        Public ReadOnly Property SystemTotalCards As Decimal
            Get
                Return SystemSalesCard + CustomerPaymentsCard
            End Get
        End Property

        Public Property CountedTotal As New CountedTotal()
        Public ReadOnly Property SystemCountedDifference As Decimal
            Get
                ' Expected minus counted, where the counted Total includes Payout.
                Return Me.SystemTotalCashAndCards - Me.CountedTotal.Total
            End Get
        End Property
        Public ReadOnly Property CashDifference As Decimal
            Get
                ' Counted cash and counted payouts are both subtracted. For example, 1,000
                ' expected with 900 cash and 100 payout counted gives 0.
                Return SystemSalesCash + CustomerPaymentsCash - CustomerRefundCash - Me.CountedTotal.Cash - Me.CountedTotal.Payout
            End Get
        End Property

        Public ReadOnly Property CardDifference As Decimal
            Get
                Return SystemSalesCard + CustomerPaymentsCard - Me.CountedTotal.Card
            End Get
        End Property

        Public Property DiscountTotal As Decimal
        Public Property RefundTotal As Decimal


    End Class

    ''' <summary>
    ''' Counted figures for either one till, set through tillno, or a combined set of tills, set
    ''' through combined_tillnos.
    ''' </summary>
    Public Class CountedTotal
        Public Property combined_tillnos As New List(Of Integer)
        Public Property tillno As Integer
        Public ReadOnly Property tillno_NiceID As String
            Get
                Return Me.tillno.ToString
            End Get
        End Property
        Public Property till_description As String
        Public Property Cash As Decimal
        Public Property Card As Decimal
        Public Property Payout As Decimal
        Public ReadOnly Property Total As Decimal
            Get
                Return Me.Cash + Me.Card + Me.Payout
            End Get
        End Property
    End Class

    Public Class PayoutDetail
        Public Property Reason As String
        Public Property Amount As Decimal
    End Class
    ''' <summary>
    ''' Payouts grouped by till. Breakdown gets one entry per payout transaction, with the amount
    ''' made positive.
    ''' </summary>
    Public Class PayoutsPerTill
        Public Property tillno As Integer
        Public ReadOnly Property tillno_NiceID As String
            Get
                Return Me.tillno.ToString
            End Get
        End Property

        Public Property till_description As String
        Public Property Breakdown As New List(Of PayoutDetail)
    End Class
End Class
End Namespace
