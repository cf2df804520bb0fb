' Records a customer payment or refund and posts it to the general ledger, the customer ledger and
' the till. Init seeds defaults from the context and config, and its context is later read by
' Process and isValid, so it must run before either. Process validates the payment, then writes
' every line under one audit number inside a single BeginSave/EndSave. CancelSalesOrder and
' ReverseSalesOrderPayment set negative tender amounts and then call Process, so both go down its
' refund path. The remaining properties derive totals and keep the settlement discount amount and
' percentage in step, and a PropertyChanged handler refreshes the description, currency and
' exchange rate.
Imports AppCore
Imports AppCore.Utils
Imports melredor.GL
Imports melredor.Invoice
Imports melredor.Common
Imports melredor.DD.Customer
Imports melredor.Queries
Imports melredor.Quote

Namespace Customer
Public Class Dbpayment
    Inherits DD.Customer.Dbpayment

    ''' <summary>
    ''' Defaults to True; within this class it is only stored and raises a change notification, and
    ''' nothing here reads it.
    ''' </summary>
    Private _AllowReverseRefund As Boolean = True
    Public Property AllowReverseRefund As Boolean
        Get
            Return _AllowReverseRefund
        End Get
        Set(value As Boolean)
            _AllowReverseRefund = value
            Me.PropertyHasChanged("AllowReverseRefund")
        End Set
    End Property

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Prepares a new payment: it keeps ddx in _ddx for later config reads, picks the till for the
    ''' active user or machine, stamps the current time and user, and fills in default bank,
    ''' currency and a fresh unique id.
    ''' </summary>
    Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Me.tillno = Inv_Tillno.GetTillNoForActiveUserOrMachine(ddx)
        Me.transactiondate = Date.Now
        Me.setBranch(ddx.DefaultBranch)
        Me.usereditno = ddx.ActiveUser.empno
        ' gl.acc.bank is the default direct-bank account, and the next line replaces it with
        ' invoice.payment.eft.bankglaccountno whenever that setting is above zero.
        Me.directbank_bankglaccno = ddx.Config.getConfigInt("gl.acc.bank")   'MUST USE exclusively: directbank
        'Banks - this setting should contain the GL account for receiving Credit Card payments.
        If ddx.Config.getConfigInt("invoice.payment.eft.bankglaccountno") > 0 Then Me.directbank_bankglaccno = ddx.Config.getConfigInt("invoice.payment.eft.bankglaccountno")
        ' Uses the invoice default currency when it is non-zero and otherwise falls back to the
        ' application default currency.
        Me.currencyno = coalesceNonZero(ddx.Config.getConfigInt("invoice.currency.default"), ddx.Config.getConfigInt("app.currency.default"))
        ' Process later passes this id to C_Security_Log so that entries keyed by it receive the
        ' posted paymentno.
        Me.unique_id = UUID()
    End Sub

    ''' <summary>
    ''' Refunds a sales order deposit less any cancellation fee, posts that refund through Process
    ''' with auto-reconcile on, and then cancels the order if it is not already cancelled.
    ''' </summary>
    Public Sub CancelSalesOrder(ddx As MelreDorContext)
        ' RefundAmountDue is never negative and never above the deposit when read through its
        ' getter, so these guards stop the refund before any posting starts.
        If Me.RefundAmountDue > Salesorder.deposit_amount_paid Then Throw New InvalidBizException("Refund Amount Due more than deposit")
        If Me.RefundAmountDue < 0 Then Throw New InvalidBizException("Refund Amount Due less than zero")

        '-- - Assumption that refund payment amount value == "Payments" column value in the Deposit(s) display and total is deposit.
        Me.amttendered = Me.RefundAmountCash * -1
        ' The cash refund goes in as a negative amount, and amttendered is given the same negative
        ' value so that TotalTenderedDiff is zero and isValid passes. If RefundAmountCash is zero,
        ' TotalAmount is zero, and Process still treats that as a refund.
        Me.cashamount = Me.RefundAmountCash * -1
        Me.description = $"Order #{Me.salesorderno_NiceID } Deposit Refund"
        ' Any amount lost by rounding the cash refund down is kept as cancellation fee. For
        ' example, if 380.47 is due and the setting rounds the cash to 380, the fee rises by 0.47,
        ' so refund plus fee still equals the deposit.
        Dim diff = Me.RefundAmountDue - Me.RefundAmountCash
        Me.amount_cancellation_fee += diff
        Me.Process(ddx, True)

        ' Process has already lowered the order's deposit_amount_paid, and only after that is the
        ' order cancelled, and only when it is not cancelled yet.
        If Me.salesorderno IsNot Nothing Then
            If Not Me.Salesorder.is_cancelled Then Me.Salesorder.Cancel(ddx)
        End If
    End Sub

    ''' <summary>
    ''' The three reverse amounts are entered as positive values, and ReverseSalesOrderPayment
    ''' negates them into the matching tender fields.
    ''' </summary>
    Private _ReverseAmountCash As Decimal
    Public Property ReverseAmountCash As Decimal
        Get
            Return _ReverseAmountCash
        End Get
        Set(value As Decimal)
            _ReverseAmountCash = value
            Me.PropertyHasChanged("ReverseAmountCash")
        End Set
    End Property

    Private _ReverseAmountDebitCard As Decimal
    Public Property ReverseAmountDebitCard As Decimal
        Get
            Return _ReverseAmountDebitCard
        End Get
        Set(value As Decimal)
            _ReverseAmountDebitCard = value
            Me.PropertyHasChanged("ReverseAmountDebitCard")
        End Set
    End Property

    Private _ReverseAmountCreditCard As Decimal
    Public Property ReverseAmountCreditCard As Decimal
        Get
            Return _ReverseAmountCreditCard
        End Get
        Set(value As Decimal)
            _ReverseAmountCreditCard = value
            Me.PropertyHasChanged("ReverseAmountCreditCard")
        End Set
    End Property

    ''' <summary>
    ''' Sum of the three reverse amounts; for example cash 50, debit 0 and credit card 30 give 80.
    ''' </summary>
    Public ReadOnly Property ReverseAmountTotal As Decimal
        Get
            Return Me.ReverseAmountCash + Me.ReverseAmountDebitCard + Me.ReverseAmountCreditCard
        End Get
    End Property

    ''' <summary>
    ''' Reverses part or all of a sales order deposit across cash, debit card and credit card, and
    ''' posts it as a refund through Process without a cancellation fee.
    ''' </summary>
    Public Sub ReverseSalesOrderPayment(ddx As MelreDorContext)
        If Me.ReverseAmountCash < 0 Then Throw New InvalidBizException("Refund Amount less than zero")
        If Me.ReverseAmountDebitCard < 0 Then Throw New InvalidBizException("Refund Debit Card Amount less than zero")
        If Me.ReverseAmountCreditCard < 0 Then Throw New InvalidBizException("Refund Credit Card Amount less than zero")
        If Me.ReverseAmountTotal <= 0 Then Throw New InvalidBizException("Refund Amount less than/equal zero")

        ' The total refunded cannot exceed the deposit already recorded on the linked sales order.
        If Me.ReverseAmountTotal > Salesorder.deposit_amount_paid Then Throw New InvalidBizException("Refund Amount more than deposit")

        '-- - Assumption that refund payment amount value == "Payments" column value in the Deposit(s) display and total is deposit.
        Me.amttendered = Me.ReverseAmountTotal * -1
        ' Each tender is negated and amttendered is set to minus the total. For example, cash 50
        ' and credit 30 give cashamount -50, creditcardamount -30 and amttendered -80, which
        ' matches TotalAmount when the other tenders are zero.
        Me.cashamount = Me.ReverseAmountCash * -1
        Me.debitcardamount = Me.ReverseAmountDebitCard * -1
        Me.creditcardamount = Me.ReverseAmountCreditCard * -1
        Me.description = $"Order #{Me.salesorderno_NiceID } Payment Reverse"
        Me.Process(ddx, True)
    End Sub


    ''' <summary>
    ''' Posts the payment. Every GL and customer ledger line shares one audit number and copies
    ''' paymentno as its document reference. When autoreconcileafter is True and no invoice is
    ''' linked, the new customer ledger credit is marked for auto-allocation.
    ''' </summary>
    Public Sub Process(ddx As MelreDorContext, autoreconcileafter As Boolean)
        ' When validation fails, the first error isValid recorded is thrown as a business
        ' exception and nothing is saved. Just below, a payment that already has an auditno is
        ' refused, so each instance posts once.
        If Not isValid() Then Throw New InvalidBizException(Me.Error)

        '----CASHBOOK
        If Me.auditno IsNot Nothing Then Throw New InvalidBizException("AuditNo not nothing can't post twice!")
        Me.loadCust(False, False)
        ' A positive TotalAmount is a payment; zero or negative is a refund. The refund flag flips
        ' the debit and credit side of every AR, cash, bank and discount line that follows.
        Dim refund As Boolean
        If Me.TotalAmount > 0 Then
            refund = False
        Else
            refund = True
        End If
        ' The customer's own branch overrides the branch set by Init.
        If Me.Cust.branchno IsNot Nothing Then Me.branchno = Me.Cust.branchno
        Dim arcontrolno As Integer = _ddx.Config.getConfigInt("gl.acc.dbcontrol")
        Dim cashcontrolno As Integer = _ddx.Config.getConfigInt("gl.acc.cashcontrol")
        ' Every ledger amount is multiplied by this rate to convert the document currency into the
        ' default currency, and is then rounded to 2 places.
        Dim roetodefault As Decimal = Me.currency_roe_default
        ' Everything from here to EndSave is saved as one unit, and a throw part-way through
        ' leaves EndSave unreached.
        ddx.BeginSave()
        Dim auditno As Integer = ddx.getAuditNo()
        ' The payment is saved before any ledger line is built, and from this point every line
        ' copies its paymentno.
        ddx.Save(Me)

        ' This note is attached to the AR ledger lines and to any linked invoice allocation, so
        ' the invoice can be traced back to this payment.
        Dim allocationnote As String = "CP #" & paymentno
        'Accounts Receivable
        Dim gla As GL.Gldetail = New GL.Gldetail()
        ' AR control line for the amount tendered. At rate 1, tendering 100 credits the AR control
        ' account with 100, while a refund of -100 debits it with 100.
        gla.auditno = auditno
        gla.docrefno = Me.paymentno
        gla.branchno = Me.branchno
        gla.projectno = Me.projectno
        If refund Then
            gla.debit = SmartRound(Math.Abs(Me.amttendered) * roetodefault, 2)
        Else
            gla.credit = SmartRound(Math.Abs(Me.amttendered) * roetodefault, 2)
        End If
        gla.reference = Me.reference
        gla.gldate = Me.transactiondate
        gla.module_ = "CP"
        gla.dbcrno = Me.custno
        gla.accountno = arcontrolno
        gla.usereditno = ddx.ActiveUserNo
        gla.description = Me.description
        ddx.Save(gla)

        ' The cash-control line covers cash, cheque, cards, voucher and other tenders. It leaves
        ' out direct bank and finance, which are posted against their own accounts, and it is
        ' skipped when that subtotal is zero.
        If Me.TotalCashAmount <> Nothing Then
            Dim glb As GL.Gldetail = New GL.Gldetail()
            glb.auditno = auditno
            glb.docrefno = Me.paymentno
            glb.branchno = Me.branchno
            glb.projectno = Me.projectno
            glb.reference = Me.reference
            glb.gldate = Me.transactiondate
            glb.module_ = "CP"
            glb.dbcrno = Me.custno

            If refund Then
                glb.credit = SmartRound(Math.Abs(Me.TotalCashAmount) * roetodefault, 2)
            Else
                glb.debit = SmartRound(Math.Abs(Me.TotalCashAmount) * roetodefault, 2)
            End If

            glb.accountno = cashcontrolno
            glb.usereditno = ddx.ActiveUserNo
            glb.dbcrno = Me.custno
            glb.description = Me.description
            ddx.Save(glb)
        End If

        ' A direct-bank amount posts to the bank account chosen in Init, and isValid requires that
        ' account when this amount is non-zero.
        If Me.directbankamount <> Nothing Then
            Dim glb As GL.Gldetail = New GL.Gldetail()
            glb.auditno = auditno
            glb.docrefno = Me.paymentno
            glb.branchno = Me.branchno
            glb.projectno = Me.projectno
            glb.reference = Me.reference
            glb.gldate = Me.transactiondate
            glb.module_ = "CP"
            glb.dbcrno = Me.custno

            If refund Then
                glb.credit = SmartRound(Math.Abs(Me.directbankamount) * roetodefault, 2)
            Else
                glb.debit = SmartRound(Math.Abs(Me.directbankamount) * roetodefault, 2)
            End If

            glb.accountno = Me.directbank_bankglaccno
            glb.usereditno = ddx.ActiveUserNo
            glb.dbcrno = Me.custno
            glb.description = Me.description
            ddx.Save(glb)
        End If

        'Add an AR Transaction (not allocated yet)
        Dim dba As Dbdetail = New Dbdetail
        ' Customer ledger line that mirrors the AR control GL line, with a credit for a payment
        ' and a debit for a refund. The other side is forced to 0 so the line is single-sided.
        dba.__ForceAutoAllocate = True
        ' Auto-allocation is requested only when auto-reconcile is on and no invoice is linked,
        ' because payments for an invoice are allocated explicitly further down.
        If autoreconcileafter And Me.invoiceno Is Nothing Then
            dba.__DoAutoAllocate = True
        Else
            dba.__DoAutoAllocate = False
        End If

        dba.auditno = auditno
        dba.docrefno = Me.paymentno
        dba.branchno = Me.branchno
        dba.projectno = Me.projectno
        If refund Then
            dba.debit = SmartRound(Math.Abs(Me.amttendered) * roetodefault, 2)
            dba.credit = 0
        Else
            dba.credit = SmartRound(Math.Abs(Me.amttendered) * roetodefault, 2)
            dba.debit = 0
        End If
        dba.reference = Me.reference
        dba.editdate = Date.Now
        dba.dbdate = Me.transactiondate
        dba.module_ = "CP"
        dba.custno = Me.custno
        dba.empno = Me.usereditno
        dba.usereditno = ddx.ActiveUserNo
        dba.clerkno = Me.usereditno
        dba.description = Me.description
        dba.allocationnote = allocationnote
        ddx.Save(dba)

        'Settlement discount
        If Me.settlement_discount_amt <> 0 Then
            ' A settlement discount also reduces the customer's debt. AR control is credited with
            ' the full discount and the customer discount account is debited with the discount net
            ' of VAT, and these sides swap on a refund.
            gla = New GL.Gldetail()
            gla.auditno = auditno
            gla.docrefno = Me.paymentno
            gla.branchno = Me.branchno
            gla.projectno = Me.projectno
            If refund Then
                gla.debit = SmartRound(Math.Abs(Me.settlement_discount_amt) * roetodefault, 2)
            Else
                gla.credit = SmartRound(Math.Abs(Me.settlement_discount_amt) * roetodefault, 2)
            End If
            gla.reference = Me.reference
            gla.gldate = Me.transactiondate
            gla.module_ = "CP"
            gla.dbcrno = Me.custno
            gla.accountno = arcontrolno

            gla.usereditno = ddx.ActiveUserNo
            gla.description = "Settlement Discount " & Me.description
            ddx.Save(gla)

            Dim glc As GL.Gldetail = New GL.Gldetail()
            ' The context is set before Account is read on the next lines, because the VAT default
            ' comes from the discount GL account.
            glc._ddx = ddx
            glc.auditno = auditno
            glc.docrefno = Me.paymentno
            glc.branchno = Me.branchno
            glc.projectno = Me.projectno
            glc.reference = Me.reference
            glc.gldate = Me.transactiondate
            glc.module_ = "CP"
            glc.dbcrno = Me.custno
            glc.accountno = ddx.Config.getConfig("gl.acc.customerdiscount")
            glc.vatno = glc.Account.vatdefaultno
            ' The VAT share is taken out of the discount, which is treated as VAT-inclusive, and
            ' is converted at the same rate.
            glc.vatamount = SmartRound(glc.Account.Vatdefault.amountFromInclusive(Math.Abs(Me.settlement_discount_amt)) * roetodefault, 2)

            ' The discount line carries the net amount, and the sign of vatamount tells the VAT
            ' line below which side to post: negative on a payment and positive on a refund.
            If refund Then
                glc.credit = SmartRound(Math.Abs(Me.settlement_discount_amt) * roetodefault - glc.vatamount, 2)
                glc.vatamount = glc.vatamount * 1
            Else
                glc.debit = SmartRound(Math.Abs(Me.settlement_discount_amt) * roetodefault - glc.vatamount, 2)
                glc.vatamount = glc.vatamount * -1
            End If

            glc.usereditno = ddx.ActiveUserNo
            glc.description = "Settlement Discount " & Me.description
            ddx.Save(glc)

            ' A separate VAT account line balances the VAT share. Negative VAT, which happens on a
            ' payment, is posted as a debit, and positive VAT is posted as a credit.
            If glc.vatamount <> 0 Then
                Dim glvat As GL.Gldetail = New GL.Gldetail
                If glc.vatamount > 0 Then
                    glvat.credit = Math.Abs(glc.vatamount)
                Else
                    glvat.debit = Math.Abs(glc.vatamount)
                End If

                glvat.accountno = glc.Account.Vatdefault(ddx)
                glvat.auditno = auditno
                glvat.branchno = Me.branchno
                glvat.projectno = Me.projectno
                glvat.description = "VAT:" & glc.description
                glvat.reference = glc.reference
                glvat.docrefno = glc.docrefno
                glvat.dbcrno = glc.dbcrno
                glvat.gldate = glc.gldate
                glvat.nota = glc.nota
                glvat.module_ = glc.module_
                glvat.vatno = Nothing
                glvat.usereditno = glc.usereditno
                ddx.Save(glvat)
            End If


            ' Customer ledger entry for the discount, with the same auto-allocate rule and sides
            ' as the main AR line, so the customer's balance drops by payment plus discount.
            dba = New Dbdetail
            dba.__ForceAutoAllocate = True
            If autoreconcileafter And Me.invoiceno Is Nothing Then
                dba.__DoAutoAllocate = True
            Else
                dba.__DoAutoAllocate = False
            End If

            dba.auditno = auditno
            dba.docrefno = Me.paymentno
            dba.branchno = Me.branchno
            dba.projectno = Me.projectno
            If refund Then
                dba.debit = SmartRound(Math.Abs(Me.settlement_discount_amt) * roetodefault, 2)
                dba.credit = 0
            Else
                dba.credit = SmartRound(Math.Abs(Me.settlement_discount_amt) * roetodefault, 2)
                dba.debit = 0
            End If

            dba.reference = Me.reference
            dba.editdate = Date.Now
            dba.dbdate = Me.transactiondate
            dba.module_ = "CP"
            dba.custno = Me.custno
            dba.empno = Me.usereditno
            dba.usereditno = ddx.ActiveUserNo
            dba.clerkno = Me.usereditno
            dba.description = "Settlement Discount " & Me.description
            dba.allocationnote = allocationnote
            ddx.Save(dba)
        End If

        'Salesorder cancellation fee
        If Me.amount_cancellation_fee > 0 Then
            ' A positive cancellation fee is charged back to the customer: the fee account is
            ' credited net of VAT, AR control is debited with the full fee, VAT is credited
            ' separately, and a customer ledger debit is added. isValid has already required the
            ' fee account setting.
            Dim cancelaccout As Long = ddx.Config.getConfigBigInt("gl.acc.salesorder.cancellation_fee")
            Dim vatamt As Decimal = Nothing
            ' VAT is worked out only when the fee account has a default VAT code, and vatamt stays
            ' 0 otherwise.
            Dim acc = ddx.Load(Of GL.Glaccount)(cancelaccout)
            If acc.vatdefaultno IsNot Nothing Then
                vatamt = acc.Vatdefault.amountFromInclusive(Me.amount_cancellation_fee)
            End If

            Dim gld As Gldetail

            ' At rate 1, a fee of 100 with VAT of 13.04 credits 86.96 here.
            Using glfee = New Gldetail
                glfee.auditno = auditno
                glfee.branchno = Me.branchno
                glfee.projectno = Me.projectno
                If Me.amount_cancellation_fee > 0 Then
                    glfee.credit = SmartRound(Math.Abs((Me.amount_cancellation_fee - vatamt) * roetodefault), 2)
                    glfee.debit = Nothing
                Else
                    glfee.credit = Nothing
                    glfee.debit = SmartRound(Math.Abs((Me.amount_cancellation_fee - vatamt) * roetodefault), 2)
                End If
                glfee.description = "Cancellation Penalty Fee"
                glfee.docrefno = Me.paymentno
                glfee.gldate = Me.transactiondate
                glfee.module_ = "CP"
                glfee.accountno = cancelaccout
                glfee.usereditno = Me.usereditno
                glfee.dbcrno = Me.custno
                'VAT stuff
                glfee.vatno = acc.vatdefaultno
                glfee.vatamount = vatamt
                ddx.Save(glfee)
                gld = glfee

            End Using

            'Plug the total AR billed, it will not match, because the penalty does not bill the discount
            Using glbal = GL.Gldetail.BalancingEntry(gld)
                ' The balancing entry is built from the fee line and then re-pointed to AR control
                ' with the full fee as a debit, for example 100 against the 86.96 fee credit and
                ' 13.04 VAT credit.
                glbal.accountno = ddx.Config.getConfigInt("gl.acc.dbcontrol")

                If Me.amount_cancellation_fee > 0 Then
                    glbal.debit = SmartRound(Math.Abs(Me.amount_cancellation_fee * roetodefault), 2)
                    glbal.credit = 0
                Else
                    glbal.debit = 0
                    glbal.credit = SmartRound(Math.Abs(Me.amount_cancellation_fee * roetodefault), 2)
                End If
                ddx.Save(glbal)
            End Using

            'Add VAT line
            If vatamt <> Nothing Then
                ' A second balancing entry copied from the fee line carries the VAT portion to the
                ' fee account's default VAT account.
                Using glvatbal = GL.Gldetail.BalancingEntry(gld)
                    glvatbal.accountno = acc.Vatdefault(ddx)

                    glvatbal.debit = 0
                    glvatbal.credit = 0
                    If vatamt > 0 Then
                        glvatbal.credit = vatamt
                    Else
                        glvatbal.debit = vatamt
                    End If
                    ddx.Save(glvatbal)
                End Using
            End If

            'AR PART
            Using ddbd As New Dbdetail
                ' Customer ledger debit for the fee, so the customer owes it. This is the amount
                ' CancelSalesOrder did not refund.
                ddbd.dbdate = Me.transactiondate
                ddbd.custno = Me.custno
                ddbd.auditno = auditno
                ddbd.docrefno = Me.paymentno
                ddbd.module_ = "CP"
                ddbd.description = "Cancellation Penalty Fee"
                If Me.amount_cancellation_fee > 0 Then
                    ddbd.debit = SmartRound(Math.Abs(Me.amount_cancellation_fee * roetodefault), 2)
                    ddbd.credit = Nothing
                Else
                    ddbd.debit = Nothing
                    ddbd.credit = SmartRound(Math.Abs(Me.amount_cancellation_fee * roetodefault), 2)
                End If
                ddbd.empno = Me.usereditno
                ddbd.clerkno = Me.usereditno
                ddbd.branchno = Me.branchno
                ddbd.projectno = Me.projectno
                ddbd.usereditno = Me.usereditno
                ddbd.serverno = Me.serverno
                ddbd.editdate = Date.Now
                ddbd.allocationnote = ""
                ddx.Save(ddbd)

            End Using
        End If

        'Finance
        If Me.amount_3rdparty_finance > 0 Then
            ' When third-party finance covers part of the payment, the finance company's own
            ' customer account is debited, both in GL AR control and in the customer ledger.
            ' isValid has already rejected a negative amount and a missing finance party.
            Dim arcontrol As Integer = _ddx.Config.getConfigInt("gl.acc.dbcontrol")
            ' This GL line names the finance company's customer number as dbcrno, not the paying
            ' customer.
            Using ar = New Gldetail
                ar.auditno = auditno
                ar.branchno = Me.branchno
                ar.projectno = Me.projectno
                If Me.amount_3rdparty_finance > 0 Then
                    ar.credit = Nothing
                    ar.debit = SmartRound(Math.Abs(Me.amount_3rdparty_finance * roetodefault), 2)
                Else
                    ar.credit = SmartRound(Math.Abs(Me.amount_3rdparty_finance * roetodefault), 2)
                    ar.debit = Nothing
                End If
                ar.description = "Finance"
                ar.docrefno = Me.paymentno
                ar.gldate = Me.transactiondate
                ar.module_ = "CP"
                ar.accountno = arcontrol
                ar.usereditno = Me.usereditno
                ar.dbcrno = Me.Finance_3Rdparty.finance_customerno

                ddx.Save(ar)
            End Using

            ' The finance company's customer ledger debit for the financed amount.
            Using ddbd As New Dbdetail
                ddbd.dbdate = Me.transactiondate
                ddbd.custno = Me.Finance_3Rdparty.finance_customerno
                ddbd.auditno = auditno
                ddbd.docrefno = Me.paymentno
                ddbd.description = Me.Finance_3Rdparty.name
                ddbd.module_ = "CP"
                If Me.amount_3rdparty_finance > 0 Then
                    ddbd.credit = Nothing
                    ddbd.debit = SmartRound(Math.Abs(Me.amount_3rdparty_finance * roetodefault), 2)
                    ' Allocations are set with loading mode switched on, and this ledger line is
                    ' recorded as fully allocated from creation.
                    ddbd.__LoadingMode = True
                    ddbd.allocations = ddbd.debit
                    ddbd.__LoadingMode = False
                Else
                    ddbd.credit = SmartRound(Math.Abs(Me.amount_3rdparty_finance * roetodefault), 2)
                    ddbd.debit = Nothing
                End If
                ddbd.empno = Me.usereditno
                ddbd.clerkno = Me.usereditno
                ddbd.branchno = Me.branchno
                ddbd.projectno = Me.projectno
                ddbd.usereditno = Me.usereditno
                ddbd.serverno = Me.serverno
                ddbd.editdate = Date.Now
                ddbd.allocationnote = ""
                ddx.Save(ddbd)

            End Using

            ' The finance fee is credited to the finance company's customer account including tax,
            ' debited to the fee GL account excluding tax, and the tax is posted to the tax code's
            ' account.
            If Me.amount_3rdparty_finance_fee <> Nothing Then
                Dim fee_taxamount As Decimal = Nothing
                If Me.Finance_3Rdparty.fee_taxno IsNot Nothing Then
                    ' Tax is added to the fee, which is treated as tax-exclusive, and is
                    ' calculated only when the finance party has a fee tax code.
                    fee_taxamount = Me.Finance_3Rdparty.Fee_Tax.amountFromExclusive(Me.amount_3rdparty_finance_fee, True)
                End If

                ' The fee plus its tax is credited to AR control against the finance company's
                ' customer number.
                Using ar = New Gldetail
                    ar.auditno = auditno
                    ar.branchno = Me.branchno
                    ar.projectno = Me.projectno
                    If Me.amount_3rdparty_finance_fee > 0 Then
                        ar.credit = SmartRound(Math.Abs((Me.amount_3rdparty_finance_fee + fee_taxamount) * roetodefault), 2)
                        ar.debit = Nothing
                    Else
                        ar.credit = Nothing
                        ar.debit = SmartRound(Math.Abs((Me.amount_3rdparty_finance_fee + fee_taxamount) * roetodefault), 2)
                    End If
                    ar.description = "Finance Fee"
                    ar.docrefno = Me.paymentno
                    ar.gldate = Me.transactiondate
                    ar.module_ = "CP"
                    ar.accountno = arcontrol
                    ar.usereditno = Me.usereditno
                    ar.dbcrno = Me.Finance_3Rdparty.finance_customerno

                    ddx.Save(ar)
                End Using

                ' Customer ledger credit on the finance company's account for the fee plus tax.
                Using ddbd As New Dbdetail
                    ddbd.dbdate = Me.transactiondate
                    ddbd.custno = Me.Finance_3Rdparty.finance_customerno
                    ddbd.auditno = auditno
                    ddbd.docrefno = Me.paymentno
                    ddbd.module_ = "CP"
                    If Me.amount_3rdparty_finance_fee > 0 Then
                        ddbd.credit = SmartRound(Math.Abs((Me.amount_3rdparty_finance_fee + fee_taxamount) * roetodefault), 2)
                        ddbd.debit = Nothing
                        ddbd.__LoadingMode = True
                        ddbd.allocations = ddbd.debit
                        ddbd.__LoadingMode = False
                    Else
                        ddbd.credit = Nothing
                        ddbd.debit = SmartRound(Math.Abs((Me.amount_3rdparty_finance_fee + fee_taxamount) * roetodefault), 2)
                    End If
                    ddbd.empno = Me.usereditno
                    ddbd.clerkno = Me.usereditno
                    ddbd.branchno = Me.branchno
                    ddbd.projectno = Me.projectno
                    ddbd.usereditno = Me.usereditno
                    ddbd.serverno = Me.serverno
                    ddbd.editdate = Date.Now
                    ddbd.allocationnote = ""
                    ddx.Save(ddbd)

                End Using

                ' The fee net of tax is debited to the finance party's own fee GL account.
                Using glfinfee = New Gldetail
                    glfinfee.auditno = auditno
                    glfinfee.branchno = Me.branchno
                    glfinfee.projectno = Me.projectno
                    If Me.amount_3rdparty_finance_fee > 0 Then
                        glfinfee.credit = Nothing
                        glfinfee.debit = SmartRound(Math.Abs(Me.amount_3rdparty_finance_fee * roetodefault), 2)
                    Else
                        glfinfee.credit = SmartRound(Math.Abs(Me.amount_3rdparty_finance_fee * roetodefault), 2)
                        glfinfee.debit = Nothing
                    End If
                    glfinfee.description = "Finance Fee"
                    glfinfee.docrefno = Me.paymentno
                    glfinfee.gldate = Me.transactiondate
                    glfinfee.module_ = "CP"
                    glfinfee.accountno = Me.Finance_3Rdparty.fee_glaccno
                    glfinfee.usereditno = Me.usereditno
                    glfinfee.dbcrno = Me.Finance_3Rdparty.finance_customerno

                    'VAT Stuff
                    If Me.Finance_3Rdparty.fee_taxno IsNot Nothing Then
                        ' The VAT amount is signed by the tax type before it is stored.
                        glfinfee.vatno = Me.Finance_3Rdparty.fee_taxno
                        glfinfee.vatamount = Me.Finance_3Rdparty.Fee_Tax.SignByType(fee_taxamount)
                    End If

                    ddx.Save(glfinfee)
                End Using

                ' The tax ledger line is written only when there is a fee tax code and a non-zero
                ' tax, and it posts to the account that Fee_Tax resolves from the context.
                If Me.Finance_3Rdparty.fee_taxno IsNot Nothing AndAlso fee_taxamount <> 0 Then
                    Using vatledgerentry = New Gldetail
                        With vatledgerentry
                            .auditno = auditno
                            .branchno = Me.branchno
                            .projectno = Me.projectno
                            .docrefno = Me.paymentno
                            .module_ = "CP"
                            .gldate = Me.transactiondate
                            .accountno = Me.Finance_3Rdparty.Fee_Tax(ddx)
                            .usereditno = Me.usereditno
                            .dbcrno = Me.Finance_3Rdparty.finance_customerno
                            If Me.Finance_3Rdparty.Fee_Tax.SignByType(fee_taxamount) > 0 Then
                                .credit = fee_taxamount
                            Else
                                .debit = fee_taxamount
                            End If
                        End With
                        ddx.Save(vatledgerentry)
                    End Using
                End If
            End If


        End If

        ' Both branches set the multiplier to 1, so each till amount keeps the payment's own sign.
        ' For example, a cash refund of -50 at rate 1 records amount_cash -50.
        Dim m As Integer
        If refund Then
            m = 1
        Else
            m = 1
        End If

        ' One till transaction records the split by tender type for the till chosen in Init,
        ' converted and rounded like the ledger lines.
        Dim FinTilltrans As New Inv_Till_Transaction()
        FinTilltrans.Init(ddx)
        FinTilltrans.auditno = auditno
        FinTilltrans.dbpaymentno = Me.paymentno
        FinTilltrans.tillno = Me.tillno
        FinTilltrans.amount_cash = SmartRound((Me.cashamount * m) * roetodefault, 2)
        FinTilltrans.amount_cheque = SmartRound((Me.chequeamount * m) * roetodefault, 2)
        FinTilltrans.amount_creditcard = SmartRound((Me.creditcardamount * m) * roetodefault, 2)
        FinTilltrans.amount_debitcard = SmartRound((Me.debitcardamount * m) * roetodefault, 2)
        FinTilltrans.amount_directbank = SmartRound((Me.directbankamount * m) * roetodefault, 2)
        FinTilltrans.amount_voucher = SmartRound((Me.voucheramount * m) * roetodefault, 2)
        FinTilltrans.amount_other = SmartRound((Me.otheramount * m) * roetodefault, 2)
        ' The till total uses TotalCashAmount, so it leaves out direct bank and finance even
        ' though those have their own columns here.
        FinTilltrans.total = SmartRound((Me.TotalCashAmount * m) * roetodefault, 2)
        FinTilltrans.transaction_date = Me.transactiondate
        FinTilltrans.custno = Me.custno
        FinTilltrans.customer_name = Me.Cust.name
        FinTilltrans.chequeno = Me.chequeno
        FinTilltrans.bankbranchcode = Me.bankbranchno
        FinTilltrans.branchno = Me.branchno
        FinTilltrans.projectno = Me.projectno
        ddx.Save(FinTilltrans)

        ' Payments made against a specific invoice are allocated to it.
        If Me.invoiceno IsNot Nothing Then
            ' A linked allocation row is added only for customers whose allocation type is Linked,
            ' and only for payments, not refunds.
            If Me.Cust.allocation_type = CustomerAllocationTypes.Linked Then
                If Not refund Then 'DONT HANDLE REFUNDS
                    ' Looks up the invoice's and this payment's customer ledger lines by module
                    ' and document number, and the payment line was saved earlier in this method.
                    Dim inv As Dbdetail = Dbdetail.Find(ddx, "INV", Me.invoiceno)
                    Dim pay As Dbdetail = Dbdetail.Find(ddx, "CP", Me.paymentno)

                    ' The allocated amount is payment plus settlement discount, so a 95 payment
                    ' with a 5 discount clears 100 of the invoice.
                    Dim amt As Decimal = SmartRound(Me.TotalPlusDiscount * roetodefault, 2)
                    If inv IsNot Nothing Then
                        Dim alc As New Dbdetaillinkedallocation
                        alc.debit_detailno = inv.dbdetailno
                        alc.credit_detailno = pay.dbdetailno
                        alc.custno = Me.custno
                        alc.allocation_debit = amt
                        alc.allocation_credit = amt
                        alc.reason = allocationnote
                        ddx.Save(alc)
                    End If
                End If
            End If


            If refund Then
                ' A refund clears every allocation and allocation note on the invoice's INV ledger
                ' rows.
                ddx.runSQL("update dbdetail set allocations=0,allocationnote='' where module = 'INV' AND docrefno=@invoiceno", New With {.invoiceno = Me.invoiceno})
            Else
                ' A payment adds payment plus discount to the invoice's allocations, capped at the
                ' invoice debit through minvalue, and appends the note after a comma. For example,
                ' a debit of 100 with allocations of 80 and a payment of 30 gives 100.
                ddx.runSQL("update dbdetail set ALLOCATIONS = minvalue(ALLOCATIONS + @credit,DEBIT),allocationnote=coalesce(allocationnote || ', ' || @note,allocationnote || @note) where module = 'INV' AND docrefno=@invoiceno", New With {.credit = SmartRound(Me.TotalPlusDiscount * roetodefault, 2), .invoiceno = Me.invoiceno, .note = allocationnote})
            End If
        End If

        ' The linked sales order's deposit counter is updated with property-change events
        ' suspended, then saved in the same unit of work.
        If Me.salesorderno IsNot Nothing Then
            Me.loadSalesorder(False, False)
            Me.Salesorder.SuspendPropertyChangeEvent()
            If refund Then
                ' On a refund the refund and the fee both come off the deposit. For example, 500 +
                ' (-380) + (-120) gives 0, so is_deposit_paid becomes False, and a result below 0
                ' is clamped to 0.
                Me.Salesorder.deposit_amount_paid = Me.Salesorder.deposit_amount_paid + Me.amttendered + (Me.amount_cancellation_fee * -1)
                If Me.Salesorder.deposit_amount_paid < 0 Then Me.Salesorder.deposit_amount_paid = 0
                Me.Salesorder.is_deposit_paid = (Me.Salesorder.deposit_amount_paid > 0)
            Else
                ' A payment marks the deposit as paid and adds the tendered amount to the running
                ' deposit total.
                Me.Salesorder.is_deposit_paid = True
                Me.Salesorder.deposit_amount_paid += Me.amttendered 'add to the deposit paid counter 
            End If
            Me.Salesorder.ResumePropertyChangeEvent()
            ddx.Save(Me.Salesorder)
        End If

        ' A linked job card gets the same deposit update as a sales order, and isValid allows only
        ' one of invoice, sales order or job card.
        If Me.jobcardno IsNot Nothing Then
            Me.loadJobcard(False, False)
            Me.Jobcard.SuspendPropertyChangeEvent()
            If refund Then
                Me.Jobcard.deposit_amount_paid = Me.Jobcard.deposit_amount_paid + Me.amttendered + (Me.amount_cancellation_fee * -1)
                If Me.Jobcard.deposit_amount_paid < 0 Then Me.Jobcard.deposit_amount_paid = 0
                Me.Jobcard.is_deposit_paid = (Me.Jobcard.deposit_amount_paid > 0)
            Else
                Me.Jobcard.is_deposit_paid = True
                Me.Jobcard.deposit_amount_paid += Me.amttendered 'add to the deposit paid counter 
            End If
            Me.Jobcard.ResumePropertyChangeEvent()
            ddx.Save(Me.Jobcard)
        End If

        ' Stamps the customer's last payment date with this transaction's date.
        ddx.runSQL("UPDATE dbmaster SET DATELASTPAYMENT = @date WHERE custno=@custno", New With {.date = CDate(Me.transactiondate), .custno = CLng(Me.custno)})
        ' Security log entries carrying this payment's unique_id are given the paymentno that was
        ' assigned when it was saved.
        C_Security_Log.SetDocRefNoFromUniqueID(ddx, Me.paymentno, Me.unique_id)
        ' auditno is set only at the end, so the audit check runs against the complete set of
        ' lines, and a later Process call is refused.
        Me.auditno = auditno
        BValidation.AssertCheckAudit(ddx, Me.auditno)
        ddx.Save(Me)
        ddx.EndSave()
    End Sub

    ''' <summary>
    ''' Sum of the cash-like tenders only. Direct bank and third-party finance are left out, which
    ''' is why they get separate GL lines.
    ''' </summary>
    Public ReadOnly Property TotalCashAmount As Decimal
        Get
            Dim _TotalCashAmount As Decimal = Nothing
            _TotalCashAmount = Me.cashamount + Me.chequeamount + Me.creditcardamount + Me.debitcardamount + Me.voucheramount + Me.otheramount
            Return _TotalCashAmount
        End Get
    End Property

    ''' <summary>
    ''' Every tender including direct bank and finance. Its sign decides payment versus refund, and
    ''' isValid requires it to equal amttendered.
    ''' </summary>
    Public ReadOnly Property TotalAmount As Decimal
        Get
            Dim _totalamount As Decimal = Nothing
            _totalamount = Me.cashamount + Me.chequeamount + Me.creditcardamount + Me.debitcardamount + Me.voucheramount + Me.directbankamount + Me.otheramount + Me.amount_3rdparty_finance
            Return _totalamount
        End Get
    End Property

    ''' <summary>
    ''' Zero when the tender breakdown matches the amount tendered, and any other value fails
    ''' validation.
    ''' </summary>
    Public ReadOnly Property TotalTenderedDiff As Decimal
        Get
            Return Me.amttendered - Me.TotalAmount
        End Get
    End Property

    ''' <summary>
    ''' Discount as a percentage of the gross, where gross means tendered plus discount. For
    ''' example, 95 tendered with a 5 discount gives 5 / 100, which is 5.00.
    ''' </summary>
    Public Property settlement_discount_perc As Decimal
        Get
            ' Zero tendered returns 0, so the division is never attempted.
            If Me.amttendered = Nothing Then Return Nothing

            Dim divp = Me.settlement_discount_amt / (Me.amttendered + Me.settlement_discount_amt)
            Return Math.Round(divp * 100, 2)
        End Get
        Set(value As Decimal)
            value = Math.Abs(value)
            ' Back-solves the gross from the tendered net. For 95 at 5 percent, 95 / 95 × 100
            ' gives 100, so the discount becomes 5.00, and a negative percentage is treated as
            ' positive.
            Dim gross As Decimal = Me.amttendered / (100 - value) * 100
            Me.settlement_discount_amt = Math.Round(gross * value / 100, 2)
        End Set
    End Property

    ''' <summary>
    ''' Payment plus settlement discount, the amount by which the customer's debt or the invoice is
    ''' reduced.
    ''' </summary>
    Public ReadOnly Property TotalPlusDiscount As Decimal
        Get
            Return Me.TotalAmount + Me.settlement_discount_amt
        End Get
    End Property

    Private _AccountOrInvoiceTotal As Decimal
    ''' <summary>
    ''' The account or invoice total being settled. Setting it keeps the current discount percentage
    ''' and recalculates the discount and the amount tendered.
    ''' </summary>
    Public Property AccountOrInvoiceTotal As Decimal
        Get
            Return _AccountOrInvoiceTotal
        End Get
        Set(value As Decimal)
            ' The percentage is read before the total changes. For example, an old total of 200
            ' with a discount of 10 gives 5 percent, so a new total of 300 gives a discount of 15
            ' and a tendered amount of 285.
            Dim perc As Decimal = Me.settlement_discount_perc_of_AccountOrInvoiceTotal
            _AccountOrInvoiceTotal = value
            Me.PropertyHasChanged("AccountOrInvoiceTotal")

            Me.settlement_discount_amt = Math.Round((Me.AccountOrInvoiceTotal * perc) / 100, 2)
            Me.amttendered = Me.AccountOrInvoiceTotal - Me.settlement_discount_amt
            Me.PropertyHasChanged("settlement_discount_perc_of_AccountOrInvoiceTotal")
            Me.PropertyHasChanged("settlement_discount_perc")
        End Set
    End Property

    ''' <summary>
    ''' Discount as a percentage of AccountOrInvoiceTotal rather than of the tendered gross.
    ''' </summary>
    Public Property settlement_discount_perc_of_AccountOrInvoiceTotal As Decimal
        Get
            ' A zero total returns 0, so the division is never attempted.
            If Me.AccountOrInvoiceTotal = Nothing Then Return Nothing

            Dim divp = Me.settlement_discount_amt / Me.AccountOrInvoiceTotal
            Return Math.Round(divp * 100, 2)
        End Get
        Set(value As Decimal)
            ' The sign is dropped, and the discount and tendered amount are then derived from the
            ' total. For example, a total of 300 at -2 gives a discount of 6 and 294 tendered.
            value = Math.Abs(value)
            Dim perc As Decimal = value
            Me.settlement_discount_amt = Math.Round((Me.AccountOrInvoiceTotal * perc) / 100, 2)
            Me.amttendered = Me.AccountOrInvoiceTotal - Me.settlement_discount_amt
            Me.PropertyHasChanged("settlement_discount_perc")
        End Set
    End Property

    ''' <summary>
    ''' The customer's current balance, or 0 when no customer is chosen.
    ''' </summary>
    Public ReadOnly Property CustomerBalance As Decimal
        Get
            If Me.custno Is Nothing Then Return Nothing
            Return Me.Cust.Balance
        End Get
    End Property

    ''' <summary>
    ''' What would remain on the customer's balance after this payment and its discount.
    ''' </summary>
    Public ReadOnly Property CustomerTotalDiff As Decimal
        Get
            Return Me.CustomerBalance - Me.TotalPlusDiscount
        End Get
    End Property

    ''' <summary>
    ''' Every change other than one named totalamount also raises TotalAmount, so the checks below
    ''' run after any tender edit.
    ''' </summary>
    Private Sub Dbpayment_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName <> "totalamount" Then Me.PropertyHasChanged("TotalAmount")

        ' A new customer or total rewrites the description as a payment or a refund by the sign of
        ' TotalAmount, and adopts the customer's currency when it has one. That currency change
        ' re-enters this handler and updates the rate.
        If e.PropertyName = "custno" Or e.PropertyName = "TotalAmount" Then
            If Me.custno IsNot Nothing Then
                If Me.TotalAmount >= 0 Then
                    Me.description = $"Customer Payment: {Me.Cust.dbcode}"
                Else
                    Me.description = $"Customer Payment Refund: {Me.Cust.dbcode}"
                End If
                If Me.Cust.currencyno IsNot Nothing Then Me.currencyno = Me.Cust.currencyno
            End If
        End If


        ' Sets the conversion rate that Process applies to every posted amount.
        If e.PropertyName = "currencyno" Then
            If Me.currencyno IsNot Nothing Then
                Dim nativecurrencyno As Integer = Me._ddx.Config.getConfigInt("app.currency.default")
                Dim docdef As Boolean = (Me.currencyno = nativecurrencyno)
                If docdef Then
                    Me.currency_roe_default = 1
                Else
                    ' For a foreign currency the rate is looked up from the application default
                    ' currency to this one, and a zero rate falls back to 1.
                    Me.currency_roe_default = Common.C_Currency.GetMulExchangeRate(_ddx, _ddx.Config.getConfigInt("app.currency.default"), Me.currencyno)
                    If Me.currency_roe_default = 0 Then Me.currency_roe_default = 1 'This is an error
                End If
            Else
                Me.currency_roe_default = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears old errors and returns False at the first failed rule, with a column error set.
    ''' Process throws with the stored error in that case.
    ''' </summary>
    Function isValid() As Boolean
        Me.ClearErrors()

        ' Dates outside the not-before and not-after settings are rejected.
        Dim begdate As Date = Me._ddx.Config.getConfigDate("gl.date.notbefore")
        Dim enddate As Date = Me._ddx.Config.getConfigDate("gl.date.notafter")

        If Me.transactiondate > enddate Then
            SetColumnError("transactiondate", "Date after Not Post After setting: " & enddate.ToShortDateString)
            Return False
        ElseIf Me.transactiondate < begdate Then
            SetColumnError("transactiondate", "Date before Not Post Before setting: " & begdate.ToShortDateString)
            Return False
        End If

        ' The tender breakdown must add up exactly to the amount tendered.
        If Me.TotalTenderedDiff <> 0 Then
            SetColumnError("TotalTenderedDiff", "Tendered and Total differ")
            Return False
        End If

        ' Counts the linked documents, because Process can update only one of invoice, sales order
        ' or job card.
        Dim docnonotempty As Integer = Nothing
        If Me.invoiceno IsNot Nothing Then docnonotempty += 1
        If Me.salesorderno IsNot Nothing Then docnonotempty += 1
        If Me.jobcardno IsNot Nothing Then docnonotempty += 1
        If docnonotempty > 1 Then
            SetColumnError("", "Multiple document numbers provided - not supported")
            Return False
        End If

        If Me.transactiondate Is Nothing Then
            _error = "Transaction date can't be empty"
            SetColumnError("", _error)
            Return False
        End If

        ' Year 1 is rejected, which rules out an unset default date.
        If Me.transactiondate.Value.Year < 2 Then
            _error = "Year has to be above 2"
            SetColumnError("", _error)
            Return False
        End If

        If Me.custno Is Nothing Then
            _error = "Customer not selected!"
            SetColumnError("", _error)
            Return False
        End If

        ' A linked invoice must exist and, when it names a customer, that customer must be the
        ' payer.
        If Me.invoiceno IsNot Nothing Then
            If Not _ddx.Exists(Of Inv_Invoice)(Me.invoiceno) Then
                SetColumnError("invoiceno", "InvoiceNo does not Exist")
                Return False
            End If
            Me.loadInvoice(False, False)
            If Me.Invoice.custno IsNot Nothing AndAlso Me.Invoice.custno <> Me.custno Then
                SetColumnError("invoiceno", "Invoice customer is not same as payment customer")
                Return False
            End If
        End If

        ' A direct-bank amount needs a bank GL account, because Process posts it there.
        If Me.directbank_bankglaccno Is Nothing And Me.directbankamount <> Nothing Then
            SetColumnError("directbank_bankglaccno", "Bank GL Account Required")
            Return False
        End If

        ' A discount needs a valid customer discount GL account, and this check is skipped when no
        ' context is set.
        If Me.settlement_discount_amt <> Nothing Then
            If _ddx IsNot Nothing Then
                If Not _ddx.Config.IsValidGlAccount("gl.acc.customerdiscount") Then
                    SetColumnError("settlement_discount_amt", "Customer Discount GL Default Not Set")
                    Return False
                End If
            End If
        End If

        ' The sign of the discount must match the sign of the amount tendered: not negative on a
        ' payment and not positive on a refund.
        If Me.amttendered > 0 And Me.settlement_discount_amt < 0 Then
            SetColumnError("settlement_discount_amt", "Settlement discount can't be negative on payment")
            Return False
        End If

        If Me.amttendered < 0 And Me.settlement_discount_amt > 0 Then
            SetColumnError("settlement_discount_amt", "Settlement discount can't be positive on refund")
            Return False
        End If

        ' Finance is only ever a positive portion of the payment, and it requires a finance party
        ' that passes its own validation.
        If Me.amount_3rdparty_finance < 0 Then
            SetColumnError("amount_3rdparty_finance", "amount_3rdparty_finance can't be negative")
            Return False
        End If

        If Me.amount_3rdparty_finance <> Nothing Then
            If Me.finance_3rdpartyno Is Nothing Then
                SetColumnError("finance_3rdpartyno", "Finance Not Selected")
                Return False
            End If
            If Me.finance_3rdpartyno IsNot Nothing Then
                If Not Me.Finance_3Rdparty.IsValid() Then
                    SetColumnError("finance_3rdpartyno", Me.Finance_3Rdparty.Error)
                    Return False
                End If
            End If
        End If

        ' A cancellation fee requires the fee GL account setting, which Process loads for posting.
        If Me.amount_cancellation_fee > 0 Then
            If _ddx.Config.getConfigBigInt("gl.acc.salesorder.cancellation_fee") = 0 Then
                SetColumnError("amount_cancellation_fee", "Cancellation Penalty Fee GL Default Account Required")
                Return False
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Holds an age analysis result beside the payment, and nothing in this class reads it.
    ''' </summary>
    Public Property RPTAgeAnalysis As Queries.customer_age_analysis

    ''' <summary>
    ''' Change is signalled only when the value actually differs.
    ''' </summary>
    Private _CashPresented As Decimal
    Public Property CashPresented As Decimal
        Get
            Return _CashPresented
        End Get
        Set(value As Decimal)
            If _CashPresented <> value Then
                _CashPresented = value
                Me.PropertyHasChanged("CashPresented")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cancellation fee as a percentage of the sales order total. It returns 0 when there is no
    ''' order or the total is zero.
    ''' </summary>
    Public Property CancellationFeeSalesOrderPercentageOfTotal As Decimal
        Get
            If Me.salesorderno IsNot Nothing Then
                If Me.Salesorder.total_inc = Nothing Then Return Nothing
                Return Math.Round(Me.amount_cancellation_fee / Me.Salesorder.total_inc * 100, 2)
            End If
            Return Nothing
        End Get
        Set(value As Decimal)
            If Me.salesorderno IsNot Nothing Then
                Dim amount As Decimal
                ' The fee is capped at the deposit paid. For example, 15 percent of 1000 is 150,
                ' but a deposit of 100 limits the fee to 100.
                amount = Math.Min(Me.Salesorder.deposit_amount_paid, Math.Round((Me.Salesorder.total_inc * value) / 100, 2))
                Me.amount_cancellation_fee = amount
            End If
        End Set
    End Property

    ''' <summary>
    ''' Deposit less fee, never below 0. For example, 500 - 120 gives 380, and a fee of 600 gives 0.
    ''' It is 0 without a sales order.
    ''' </summary>
    Public ReadOnly Property RefundAmountDue As Decimal
        Get
            If Me.salesorderno IsNot Nothing Then
                Return Math.Max(0, Math.Round(Me.Salesorder.deposit_amount_paid - Me.amount_cancellation_fee, 2))
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Before posting, this is the amount due rounded down by the configured rule. After posting it
    ''' is the refund actually tendered.
    ''' </summary>
    Public ReadOnly Property RefundAmountCash As Decimal
        Get
            If Me.auditno IsNot Nothing Then
                Return Math.Abs(Me.amttendered)
            Else
                Return RoundDownToSetting(_ddx, Me.RefundAmountDue)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Before posting, this is the order's current deposit. After posting the deposit has already
    ''' been reduced, so it is rebuilt as refund plus fee, for example 380 + 120 = 500.
    ''' </summary>
    Public ReadOnly Property RefundDepositPaid As Decimal
        Get
            If Me.salesorderno IsNot Nothing Then
                If Me.auditno IsNot Nothing Then
                    Return Math.Abs(Me.amttendered) + Me.amount_cancellation_fee
                End If
                Return Me.Salesorder.deposit_amount_paid
            End If
            Return Nothing
        End Get
    End Property

End Class
End Namespace
