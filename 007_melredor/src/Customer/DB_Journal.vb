' Represents a customer journal batch whose detail lines are validated and then posted to the
' ledgers. Process runs inside one save transaction under one audit number. For each line it
' writes a general-ledger entry on the customer control account, a debtors-ledger entry, optional
' invoice allocation rows, a VAT entry, a contra entry on the line's GL account,
' settlement-discount entries, a till transaction for cash-control postings and the customer's
' last payment date. Amounts are multiplied by currency_roe_default, which the property-change
' handler and AfterLoad keep non-zero. The stored _ddx context from Init or loading is needed by
' addLine, the save hook and the currency handler.
Imports System.ComponentModel
Imports AppCore
Imports melredor.Common

Namespace Customer
Public Class Db_Journal
    Inherits melredor.DD.Customer.Db_Journal

    ''' <summary>
    ''' Detail lines are linked to this journal through the "custjournalno" column; their
    ''' ItemChanged events are handled further down to flag the journal as changed.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Db_Journal, Db_Journal_Detail)("custjournalno", Me, Nothing)

    ''' <summary>
    ''' Sets the defaults for a new journal and stores the context in _ddx, which addLine,
    ''' ModifiedBeforeSave and the currency handler read later, so it must run before those.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        Me.description = "Cust.Journal " & Date.Now.ToString("dd/MM/yyyy HH:mm")
        Me.branchno = ddx.Config.getConfigInt("branch.default")
        Me.edituserno = ddx.ActiveUserNo
        Me.jtype = "A"
        Me.Details.NewMaster()
        ' The currency comes from Utils.coalesceNonZero over the invoice-currency and app-currency
        ' config values.
        Me.currencyno = Utils.coalesceNonZero(ddx.Config.getConfigInt("invoice.currency.default"),
                                              ddx.Config.getConfigInt("app.currency.default"))

    End Sub

    ''' <summary>
    ''' Creates a detail line initialised with this journal's context and appends it to Details;
    ''' _ddx must already be set.
    ''' </summary>
    Public Function addLine() As Db_Journal_Detail
        Dim d As New Db_Journal_Detail
        d.Init(Me._ddx)
        Me.Details.Add(d)
        Return d
    End Function

    ''' <summary>
    ''' A zero rate would turn every posted amount in Process into 0, so a rate of 0 is replaced by
    ''' 1 before anything else.
    ''' </summary>
    Private Sub Db_Journal_AfterLoad() Handles Me.AfterLoad
        If Me.currency_roe_default = 0 Then
            Me.currency_roe_default = 1
        End If

        ' Completed journals keep their stored currency, and without a context there is no config
        ' to read a default from.
        If Me.completed Then Return

        If Me._ddx Is Nothing Then Return

        If Me.currencyno Is Nothing Then
            Me.currencyno = Utils.coalesceNonZero(Me._ddx.Config.getConfigInt("invoice.currency.default"),
                                              Me._ddx.Config.getConfigInt("app.currency.default"))
        End If

    End Sub

    ''' <summary>
    ''' Stamps the edit date and user on every modified save, using the stored context.
    ''' </summary>
    Private Sub Db_Journal_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        Me.editdate = DateTime.Now
        Me.edituserno = _ddx.ActiveUserNo
    End Sub

    ''' <summary>
    ''' Init creates journals with jtype "A"; only "P" counts as a payment, which makes Process zero
    ''' the line VAT.
    ''' </summary>
    Public ReadOnly Property isPayment As Boolean
        Get
            Return Me.jtype = "P"
        End Get
    End Property

    ''' <summary>
    ''' Returns False with _error set when the journal has no lines or when a line reports an error.
    ''' The first failing line stops the check, and its position is kept in _errdetailidx. Completed
    ''' journals pass without their lines being checked.
    ''' </summary>
    Public Function isValid() As Boolean
        ' Clears errors first so a message from an earlier failed check does not survive a
        ' successful one.
        Me.ClearErrors()
        If Me.completed Then Return True

        Me._errdetailidx = Nothing

        If Me.Details.Count = 0 Then
            Me._error = "No journal lines"
            Return False
        End If
        Dim d As Db_Journal_Detail

        For Each d In Me.Details
            d.isValid()
            If Not String.IsNullOrEmpty(d.Error) Then
                Me._error = d.Error
                Me._errdetailidx = Me.Details.IndexOf(d)
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Empty lines are gathered first and deleted afterwards, because removing items from Details
    ''' while enumerating it would break the For Each.
    ''' </summary>
    Public Sub removeEmptyRows()
        Dim al As New ArrayList
        Dim d As Db_Journal_Detail
        For Each d In Me.Details
            If d.isEmpty Then
                al.Add(d)
            End If
        Next
        For Each d In al
            Me.Details.DeleteItem(Me._ddx, d)
        Next

    End Sub


    ''' <summary>
    ''' Posts every line to the ledgers. It throws InvalidBizException when the journal is
    ''' completed, invalid, already processed or has no control account configured. Any failure
    ''' rolls the transaction back and restores completed and auditno.
    ''' </summary>
    Public Sub Process(ddx As MelreDorContext)
        Dim audno As Integer
        Dim customerbranchno As Integer?
        Dim vataccno As Integer?

        If Me.completed Then Throw New InvalidBizException("Can't post a completed batch")
        If Not Me.isValid Then Throw New InvalidBizException(Me._error)

        BValidation.HasBeenProcessedCheck(ddx, Me)

        ' A value of 0 means the customer control account setting is missing.
        Dim ctrlaccno As Integer = ddx.Config.getConfigInt("gl.acc.dbcontrol")

        If ctrlaccno = 0 Then
            Throw New InvalidBizException("Customer Control GL Account not set")
        End If

        Dim dbd As Dbdetail
        Dim gld As GL.Gldetail
        Dim lgld As GL.Gldetail
        Try
        ' Every entry written below shares the single audit number taken here, and that number is
        ' checked at the end by AssertCheckAudit.
        ddx.BeginSave(False, False, Nothing, Nothing)
        audno = ddx.getAuditNo(Nothing)
        ' Journal amounts are multiplied by this rate and rounded to 2 places, e.g. debit 100 at
        ' rate 1.25 posts 125.00.
        Dim rate = Me.currency_roe_default
        For Each dbj As Db_Journal_Detail In Me.Details
            dbj.loadCustomer(False, False)
            ' Lines whose customer has no branch post to the journal's branch.
            If dbj.Customer.branchno Is Nothing Then
                customerbranchno = Me.branchno
            Else
                customerbranchno = dbj.Customer.branchno
            End If

            '//  Create general ledger DEBIT record
            '//  Credit - amount credited must be posted to debit control account
            gld = New GL.Gldetail
            gld.auditno = audno
            gld.branchno = customerbranchno
            gld.projectno = projectno
            ' The control-account entry keeps the line's own debit/credit sides; the contra entry
            ' further down swaps them so the pair balances.
            gld.credit = Utils.SmartRound(dbj.credit * rate, 2)
            gld.debit = Utils.SmartRound(dbj.debit * rate, 2)
            gld.description = dbj.description
            gld.reference = dbj.reference
            gld.docrefno = Me.journalno
            gld.gldate = dbj.transdate
            gld.createdate = DateTime.Now
            gld.nota = dbj.note
            gld.module_ = "CJ"
            gld.dbcrno = dbj.customerno
            gld.vatno = vataccno
            gld.accountno = ctrlaccno
            gld.usereditno = ddx.ActiveUserNo
            gld.dbcrno = dbj.customerno

            ddx.Save(gld)
            '//  Create Debtors ledger record
            dbd = New Dbdetail
            dbd.auditno = audno
            dbd.branchno = customerbranchno
            dbd.projectno = projectno
            dbd.credit = Utils.SmartRound(dbj.credit * rate, 2)
            dbd.debit = Utils.SmartRound(dbj.debit * rate, 2)
            dbd.description = dbj.description
            dbd.reference = dbj.reference
            dbd.editdate = DateTime.Now
            dbd.dbdate = dbj.transdate
            dbd.nota = dbj.note
            dbd.module_ = "CJ"
            dbd.custno = dbj.customerno
            dbd.docrefno = Me.journalno
            dbd.empno = Me.edituserno
            dbd.usereditno = ddx.ActiveUserNo
            dbd.clerkno = Me.edituserno

            dbd.orderno = dbd.reference
            '// Test to see if we need to allocate the cash tx to an invoice or on-account invoice
            If dbj.invoiceno <> 0 Then
                ddx.runSQL("UPDATE DBDETAIL SET ALLOCATIONS = minvalue(ALLOCATIONS + @credit,DEBIT) WHERE docrefno = @invoiceno AND module = 'INV'",
                                  New With {.invoiceno = dbj.invoiceno,
                                            .credit = Utils.SmartRound(dbj.credit * rate, 2)})
            End If
            ' The debtors row must be saved before the linked allocation below, which reads its
            ' dbdetailno.
            ddx.Save(dbd)

            '// "Allocate" the cash receipt, together with the payment (and not individually as in the past)
            If dbj.invoiceno <> 0 AndAlso dbj.Customer.allocation_type = CustomerAllocationTypes.Linked Then
                Dim dbp As Dbdetail
                Dim dbi As Dbdetail
                dbi = Dbdetail.Find(ddx, "INV", dbj.invoiceno)
                dbp = dbd
                Dim allocAmt = dbd.credit
                If Not (dbi Is Nothing) Then
                    Dim dba As New Dbdetaillinkedallocation
                    dba.debit_detailno = dbi.dbdetailno
                    dba.credit_detailno = dbp.dbdetailno
                    dba.custno = dbj.customerno
                    dba.allocation_debit = allocAmt
                    dba.allocation_credit = allocAmt
                    dba.reason = String.Format("Customer Journal #{0}", Me.journalno)
                    ddx.Save(dba)
                End If
            End If

            ' VAT is carved out of the larger side. E.g. debit 115, VAT 15, rate 1: vatcr=15 and
            ' debitamt=100, so the control debit 115 is matched by a VAT credit of 15 and a contra
            ' credit of 100.
            Dim creditamt As Decimal = dbd.credit
            Dim debitamt As Decimal = dbd.debit
            dbj.loadVattype(False, False)
            Dim vattab As Common.C_Vattable = dbj.Vattype
            ' Payment journals zero and save each line's VAT, so no VAT entry is posted for them.
            If Me.isPayment Then
                dbj.vatamount = 0
                ddx.Save(dbj)
            End If
            Dim vatcr As Decimal = 0
            Dim vatdr As Decimal = 0
            ' When credit and debit are equal, the VAT is treated as a debit and taken from the
            ' credit amount.
            If dbj.credit < dbj.debit Then
                vatcr = Utils.SmartRound(dbj.vatamount * rate, 2)
                debitamt = debitamt - vatcr
            Else
                vatdr = Utils.SmartRound(dbj.vatamount * rate, 2)
                creditamt = creditamt - vatdr
            End If

            ' A VAT entry is written only when the VAT type has a positive rate and the line VAT
            ' is positive.
            If vattab.rate_per > 0 And dbj.vatamount > 0 Then
                Dim vd As New GL.Gldetail
                vd.accountno = vattab(ddx)
                vd.auditno = audno
                vd.branchno = customerbranchno
                vd.projectno = projectno
                vd.credit = vatcr
                vd.debit = vatdr
                vd.description = "VAT:" & dbj.description
                vd.reference = dbj.reference
                vd.docrefno = Me.journalno
                vd.dbcrno = dbj.customerno
                vd.gldate = dbj.transdate
                vd.nota = dbj.note
                vd.module_ = "CJ"
                vd.vatno = vataccno
                vd.usereditno = ddx.ActiveUserNo
                ddx.Save(vd)
            End If

            ' The contra entry on the line's GL account takes the swapped, VAT-net amounts, so
            ' line debits post here as credits and the reverse.
            lgld = New GL.Gldetail
            lgld.auditno = audno
            lgld.branchno = customerbranchno
            lgld.projectno = projectno
            lgld.credit = debitamt
            lgld.debit = creditamt
            lgld.description = dbj.description
            lgld.reference = dbj.reference
            lgld.docrefno = Me.journalno
            lgld.gldate = dbj.transdate
            lgld.nota = dbj.note
            lgld.module_ = "CJ"
            lgld.vatno = dbj.vattypeno
            lgld.dbcrno = dbj.customerno
            lgld.accountno = dbj.glaccno
            lgld.usereditno = ddx.ActiveUserNo
            ' The VAT recorded on the contra entry is negative when its debit side is larger, e.g.
            ' credit 100 with vatdr 15 records -15.
            If creditamt > debitamt Then
                lgld.vatamount = Math.Abs(vatdr) * -1
            Else
                lgld.vatamount = Math.Abs(vatcr)
            End If
            lgld.dbcrno = dbj.customerno
            ddx.Save(lgld)
            ' lgld is reused for the discount postings, so the contra entry is kept here for the
            ' till check after them.
            Dim cashgld As GL.Gldetail = lgld

            ' Settlement discount adds a control-account entry on the line's larger side, then a
            ' discount-account entry net of VAT on the other side with its own VAT entry, then a
            ' debtors entry with optional allocation. All of these use the journal's branch.
            If dbj.settlement_discount_amt <> 0 Then
                ' Need to create an GL credit entry for any settlement discounts

                gld = New GL.Gldetail
                gld.auditno = audno
                gld.docrefno = Me.journalno
                gld.branchno = Me.branchno
                gld.projectno = Me.projectno
                If dbj.debit > dbj.credit Then
                    gld.debit = Utils.SmartRound(Math.Abs(dbj.settlement_discount_amt) * rate, 2)
                Else
                    gld.credit = Utils.SmartRound(Math.Abs(dbj.settlement_discount_amt) * rate, 2)
                End If
                gld.reference = dbj.reference
                gld.gldate = dbj.transdate
                gld.module_ = "CJ"
                gld.dbcrno = dbj.customerno

                gld.accountno = ctrlaccno
                gld.usereditno = ddx.ActiveUserNo
                gld.description = String.Format("Settlement Discount {0}", dbj.description)
                ddx.Save(gld)

                lgld = New GL.Gldetail
                ' The context is set before Account is read in the next lines.
                lgld._ddx = ddx
                lgld.auditno = audno
                lgld.docrefno = Me.journalno
                lgld.branchno = Me.branchno
                lgld.projectno = Me.projectno
                lgld.reference = dbj.reference
                lgld.gldate = dbj.transdate
                lgld.module_ = "CJ"
                lgld.dbcrno = dbj.customerno

                lgld.accountno = ddx.Config.getConfig("gl.acc.customerdiscount")
                lgld.vatno = lgld.Account.vatdefaultno
                ' The VAT part is taken from the discount account's default VAT type as if the
                ' discount included VAT, converted and rounded. The net posted is the converted
                ' discount minus this VAT.
                lgld.vatamount = Utils.SmartRound(lgld.Account.Vatdefault.amountFromInclusive(Math.Abs(dbj.settlement_discount_amt)) * rate, 2)
                If dbj.debit > dbj.credit Then
                    lgld.credit = Utils.SmartRound(Math.Abs(dbj.settlement_discount_amt) * rate - lgld.vatamount, 2)
                    lgld.vatamount = lgld.vatamount * 1
                Else
                    lgld.debit = Utils.SmartRound(Math.Abs(dbj.settlement_discount_amt) * rate - lgld.vatamount, 2)
                    ' A negative VAT marks a debit-side discount; the sign decides the side of the
                    ' VAT entry below.
                    lgld.vatamount = lgld.vatamount * -1
                End If
                lgld.usereditno = ddx.ActiveUserNo
                lgld.description = String.Format("Settlement Discount {0}", dbj.description)
                ddx.Save(lgld)
                ' The VAT entry sits on the same side as the net discount entry, so together they
                ' equal the control-account discount entry.
                If lgld.vatamount <> 0 Then
                    Dim sd As New GL.Gldetail
                    If lgld.vatamount > 0 Then
                        sd.credit = Math.Abs(lgld.vatamount)
                    Else
                        sd.debit = Math.Abs(lgld.vatamount)
                    End If
                    sd.accountno = lgld.Account.Vatdefault(ddx)
                    sd.auditno = audno
                    sd.branchno = Me.branchno
                    sd.projectno = Me.projectno
                    sd.description = "VAT:" & lgld.description
                    sd.reference = lgld.reference
                    sd.docrefno = lgld.docrefno
                    sd.dbcrno = lgld.dbcrno
                    sd.gldate = lgld.gldate
                    sd.nota = lgld.nota
                    sd.module_ = lgld.module_
                    sd.vatno = vataccno
                    sd.usereditno = lgld.usereditno

                    ddx.Save(sd)

                End If
                '// Create Debtors ledger settlement discount entry
                dbd = New Dbdetail
                dbd.auditno = audno
                dbd.docrefno = Me.journalno
                dbd.branchno = Me.branchno
                dbd.projectno = Me.projectno
                If dbj.debit > dbj.credit Then
                    dbd.debit = Utils.SmartRound(Math.Abs(dbj.settlement_discount_amt) * rate, 2)
                    dbd.credit = 0
                Else
                    dbd.credit = Utils.SmartRound(Math.Abs(dbj.settlement_discount_amt) * rate, 2)
                    dbd.debit = 0
                End If
                dbd.reference = dbj.reference
                dbd.editdate = DateTime.Now
                dbd.dbdate = dbj.transdate
                dbd.module_ = "CJ"
                dbd.custno = dbj.customerno
                dbd.empno = ddx.ActiveUserNo
                dbd.usereditno = ddx.ActiveUserNo
                dbd.clerkno = ddx.ActiveUserNo

                dbd.description = String.Format("Settlement Discount {0}", dbj.description)
                '// Test to see if we need to allocate the cash tx to an invoice or on-account invoice
                If dbj.invoiceno <> 0 Then
                    ddx.runSQL("UPDATE DBDETAIL SET ALLOCATIONS = minvalue(ALLOCATIONS + @credit,DEBIT) WHERE docrefno = @invoiceno AND module = 'INV'",
                                  New With {.invoiceno = dbj.invoiceno,
                                            .credit = Utils.SmartRound(dbj.settlement_discount_amt * rate, 2)})
                End If
                ddx.Save(dbd)
                '// "Allocate" the cash receipt, together with the payment (and not individually as in the past)
                If dbj.invoiceno <> 0 AndAlso dbj.Customer.allocation_type = CustomerAllocationTypes.Linked Then
                    Dim dbp As Dbdetail
                    Dim dbi As Dbdetail
                    dbi = Dbdetail.Find(ddx, "INV", dbj.invoiceno)
                    dbp = dbd
                    Dim allocAmt = dbd.credit
                    If Not (dbi Is Nothing) Then
                        Dim dba As New Dbdetaillinkedallocation
                        dba.debit_detailno = dbi.dbdetailno
                        dba.credit_detailno = dbp.dbdetailno
                        dba.custno = dbj.customerno
                        dba.allocation_debit = allocAmt
                        dba.allocation_credit = allocAmt
                        dba.reason = String.Format("Customer Journal Settlement Discount #{0}", Me.journalno)
                        ddx.Save(dba)
                    End If
                End If

            End If

            ' The till check works on the line's contra entry, not on any discount entry written
            ' since.
            lgld = cashgld
            Dim ctrlcashaccno = ddx.Config.getConfigInt("gl.acc.cashcontrol")
            ' A till transaction is recorded only when the contra account is the configured cash
            ' control account. Cash is positive for a debit and negative for a credit.
            If lgld.accountno = ctrlcashaccno Then
                '//  Create till transaction
                Dim sa As New Invoice.Inv_Till_Transaction
                sa.Init(ddx)
                sa.auditno = audno
                sa.tillno = Invoice.Inv_Tillno.GetTillNoForActiveUserOrMachine(ddx)
                If lgld.debit > lgld.credit Then
                    sa.amount_cash = lgld.debit
                Else
                    sa.amount_cash = lgld.credit * -1
                End If

                sa.total = sa.amount_cash
                sa.transaction_date = lgld.gldate
                sa.branchno = customerbranchno
                sa.projectno = Me.projectno
                sa.custno = dbj.customerno
                ddx.Save(sa)
            End If

            ' The customer is reloaded and its last payment date set to the line date for every
            ' line, whatever its type.
            dbj.loadCustomer(False, False)
            dbj.Customer.datelastpayment = dbj.transdate

            ddx.Save(dbj.Customer)
        Next

        ' The journal is marked completed and saved with its details only after all lines are
        ' posted, and EndSave then commits everything together.
        Me.auditno = audno
        BValidation.AssertCheckAudit(ddx, Me.auditno)
        Me.completed = True
        ddx.Save(Me)

        Me.Details.Save(ddx)

        ddx.EndSave(False)
        Catch ex As Exception
            ' Rolling back and restoring completed and auditno lets the same in-memory journal be
            ' corrected and posted again; the original exception is rethrown.
            ddx.RollbackTransaction()
            Me.completed = False
            Me.auditno = Nothing
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Any change to a detail line flags the journal itself as changed under a placeholder property
    ''' name.
    ''' </summary>
    Private Sub Details_ItemChanged() Handles Details.ItemChanged
        Me.PropertyHasChanged("NotSet")
    End Sub

    ''' <summary>
    ''' Recomputes the rate whenever currencyno changes. It is 1 for no currency or the app default
    ''' currency; otherwise the rate from the app currency to the journal currency is used. A 0
    ''' result falls back to 1.
    ''' </summary>
    Private Sub Db_Journal_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "currencyno" Then
            If Me.currencyno Is Nothing Then
                Me.currency_roe_default = 1
            ElseIf Me.currencyno = _ddx.Config.getConfigInt("app.currency.default") Then
                Me.currency_roe_default = 1
            Else
                Me.currency_roe_default = Common.C_Currency.GetMulExchangeRate(_ddx,
                                                                       _ddx.Config.getConfigInt("app.currency.default"),
                                                                       Me.currencyno)
                If Me.currency_roe_default = 0 Then
                    Me.currency_roe_default = 1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes one spreadsheet row per line, skipping empty lines and lines without a GL account or
    ''' VAT type.
    ''' </summary>
    Public Sub ExportToXLSX(fn As String)
        Dim rs As New List(Of Dictionary(Of String, Object))
        Dim rr As Dictionary(Of String, Object)
        For Each o As Db_Journal_Detail In Me.Details
            If o.isEmpty Then Continue For
            If o.glaccno Is Nothing Then Continue For

            If o.vattypeno Is Nothing Then Continue For

            rr = New Dictionary(Of String, Object)
            rr("Customer Code") = o.Customer.dbcode
            rr("Date") = o.transdate


            If Not (o.glaccno Is Nothing) Then
                rr("GL Account") = o.Glacc.c_path
            End If


            rr("Debit") = o.debit
            rr("Credit") = o.credit
            rr("Description") = o.description
            rr("Reference") = o.reference
            rr("InvoiceNo") = o.invoiceno
            rr("Settlement Discount") = o.settlement_discount_amt
            rs.Add(rr)
        Next
        XLSWriter.WriteRSToXLS(fn, rs, Nothing)

    End Sub

    ''' <summary>
    ''' Deleting a journal that has already been processed is blocked by the same check Process
    ''' uses.
    ''' </summary>
    Private Sub Db_Journal_BeforeDelete() Handles Me.BeforeDelete
        BValidation.HasBeenProcessedCheck(Me._ddx, Me)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no edit user is set; otherwise the user is loaded before its employee
    ''' code is read.
    ''' </summary>
    Public ReadOnly Property EditUserEmpCode As String
        Get
            If Me.edituserno Is Nothing Then Return Nothing

            Me.loadEdituser(False, True)
            Return Me.Edituser.empcode
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when no branch is set; otherwise the branch is loaded before its name is
    ''' read.
    ''' </summary>
    Public ReadOnly Property BranchName As String
        Get
            If Me.branchno Is Nothing Then Return Nothing

            Me.loadBranch(False, True)
            Return Me.Branch.branch_name

        End Get
    End Property
End Class
End Namespace
