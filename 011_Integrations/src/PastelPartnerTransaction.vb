' Imports ACCTRN transaction rows into the general ledger and, where enabled, into customer and
' supplier history, then posts closing adjustments. Run makes one pass over the rows to collect
' their audit numbers and create any missing audit trail records. A second pass hands each row to
' Import, which maps it once by a composite key. Import reads the two AccountingPeriods fields
' that Run loads, so Run must set them before any row is delivered. After the rows, Run can book
' prior-year profit to a retained earnings account, mark reconcilable GL lines, and journal
' differences between stored customer totals and their age analysis.
Imports melredor
Imports melredor.GL
Imports AppCore.Utils

Public Class PastelPartnerTransaction
    Inherits PastelPartnerBase

    Public Overrides Property Name As String = "Transactions"

    ''' <summary>
    ''' Holds one ACCTRN row; FillStruct copies the split row's fields into it. Import reads Per,
    ''' Date, ThisCurrAmount, GDC, Acc, Type, Refrence, Description and the three ID fields.
    ''' </summary>
    Public NotInheritable Class ACCTRN
        Public GDC As String
        Public Acc As String
        Public DiscFlag As String
        Public CurrCode As Integer
        Public Spare As String
        Public Per As Integer
        Public [Date] As Date
        Public Type As Integer
        Public Refrence As String
        Public JobCode As String
        Public Amount, TaxAmount, ThisCurrTaxAmount, BankTaxAmount, ThisCurrAmount, BankCurrAmount As Decimal
        Public ReconFlag As Integer
        Public Description As String
        Public TaxType As Integer
        Public Country, Generated, PayBased As String
        Public UserID, WhichUserRef, LinkAcc, ChequeFlag As String
        Public LinkID As Integer
        Public CreatedInInvoice As Boolean
        Public TaxReportDate As Date
        Public TaxReportPeriod As Integer
        Public BatchID As Integer
        Public Autonumber As Integer
        Public TransactionID As Integer
        Public Exported, ExportRef As String
        Public ExportNum As Integer
    End Class

    ''' <summary>
    ''' Periods of the current and prior year, loaded by Run from shared objects before any row is
    ''' imported; Import uses them to check where a row's date falls.
    ''' </summary>
    Private _accperiodsThisYear As AccountingPeriods
    Private _accperiodsLastYear As AccountingPeriods

    ''' <summary>
    ''' Posts one row. It skips rows already mapped and decides from the row's period which detail
    ''' kinds may be written. It builds a GL detail whose side comes from the sign of
    ''' ThisCurrAmount, and for D or C rows it may also save a matching history line. It works on
    ''' the context DeliverP passes in.
    ''' </summary>
    Private Sub Import(ddx As melredor.MelreDorContext, bits() As String)

        Dim m As New ACCTRN
        PastelPartner.FillStruct(bits, m)

        ' The key joins TransactionID, Autonumber and BatchID with a separator (12, 3, 45 gives
        ' "12-3-45"), so rows whose numbers run together alike keep apart. A row whose key is
        ' already mapped is skipped, so a rerun does not post it again.
        Dim localid As String = $"{m.TransactionID}-{m.Autonumber}-{m.BatchID}"
        If hasLocalID(Of Gldetail)(localid) Then Exit Sub

        ' Local copies of the import options, so a row's period can switch detail kinds off for
        ' this row alone without changing the importer settings.
        Dim importGLdetail As Boolean = Importer.option_GLDetail
        Dim importCUSTOMERdetail As Boolean = Importer.option_CustomerDetail
        Dim importSUPPLIERdetail As Boolean = Importer.option_SupplierDetail
        Dim historySaved As Boolean = False

        Dim d As New Gldetail
        d.createdate = m.Date
        d.editdate = m.Date
        d.nota = ""
        If m.Per > 0 Then
            Dim aposperiod As AccountingPeriods.AccountingPeriod = Nothing
            Dim elcperiod As AccountingPeriods.AccountingPeriod
            ' Periods above 13 are reduced by 100 before lookup, so Per 101 reads period 1 of both
            ' years, while Per 5 reads period 5 directly.
            If m.Per > 13 Then
                elcperiod = _accperiodsThisYear.GetPeriod(m.Per - 100)
                aposperiod = _accperiodsLastYear.GetPeriod(m.Per - 100)
            Else
                elcperiod = _accperiodsThisYear.GetPeriod(m.Per)
                aposperiod = _accperiodsLastYear.GetPeriod(m.Per)
            End If

            ' Every branch sets the GL date to the row date; they differ only in side effects. A
            ' date in last year's matching period with Per 1 drops the GL and supplier details. A
            ' date in neither period tags the note.
            If m.Date >= elcperiod.Begin And m.Date <= elcperiod.End Then
                d.gldate = m.Date
            ElseIf m.Date >= aposperiod.Begin And m.Date <= aposperiod.End Then
                d.gldate = m.Date
                If m.Per = 1 Then
                    importGLdetail = False
                    importSUPPLIERdetail = False
                End If
            Else
                d.gldate = m.Date
                d.nota &= "PostedPrevPeriod"
            End If
        Else
            ' A period of zero or below turns off all three detail kinds, so such a row saves
            ' nothing and gets no mapping.
            importGLdetail = False
            importCUSTOMERdetail = False
            importSUPPLIERdetail = False
            d.gldate = m.Date
        End If

        d.description = m.Description
        d.reference = m.Refrence
        d.nota &= $" Pastel Import,TransID:{m.TransactionID},Auditno:{m.Autonumber},BatchID:{m.BatchID}"
        ''Debtors,Creditors,General
        ' Note;Pastel NEGATIVE transaction are actually Credits
        If m.ThisCurrAmount > 0 Then
            d.debit = Math.Abs(m.ThisCurrAmount)
        Else
            ' Zero also lands here, leaving both sides zero. Example: ThisCurrAmount -125.5 gives
            ' credit 125.5 and no debit.
            d.credit = Math.Abs(m.ThisCurrAmount)
        End If
        ' Rounded to cents with halves away from zero, so 10.005 becomes 10.01; the customer and
        ' supplier lines copy these rounded values.
        d.debit = Math.Round(d.debit, 2, MidpointRounding.AwayFromZero)
        d.credit = Math.Round(d.credit, 2, MidpointRounding.AwayFromZero)
        d.seqno = m.TransactionID
        d.auditno = m.Autonumber

        ' A missing audit number falls back to 1, which Run always seeds into its audit trail set,
        ' so the referenced audit row exists.
        If d.auditno Is Nothing Then d.auditno = 1

        d.branchno = ddx.DefaultBranchNo

        ' Module and document reference come from the row type, reference and GDC. An INV document
        ' already imported only adds a note naming the local invoice number.
        Dim docref As PastelPartnerDocument.ExtractModDocrefResult = PastelPartnerDocument.ExtractModDocref(m.Type, m.Refrence, m.GDC)
        d.docrefno = docref.DocRef

        d.module_ = docref.Modu
        If docref.Modu = "INV" And Importer.option_Invoice AndAlso hasLocalID(Of melredor.Invoice.Inv_Invoice)(docref.DocRef) Then
            Dim localinvno As Integer = getLocalID(Of melredor.Invoice.Inv_Invoice)(docref.DocRef)
            d.nota &= $" Pastel Invoice {docref.DocRef} As {localinvno}"
        End If

        ' GDC picks the ledger. G maps the account code, or creates an account named after the
        ' unmapped code. D and C post to the configured debtor or creditor control account. With
        ' option_GL off, a G row gets no account number here.
        If m.GDC = "G" Then
            If Importer.option_GL Then
                If hasLocalID(Of Glaccount)(m.Acc) Then
                    d.accountno = getLocalID(Of Glaccount)(m.Acc)
                Else
                    d.accountno = Glaccount.forName(ddx, $"PastelMissing-{m.Acc}", Nothing, Glacctype.AssetIntangible).accountno
                End If
            End If
        ElseIf m.GDC = "D" Then
            d.accountno = ddx.Config.GL_Debtor_Control

            ' History is written only while customer detail is still allowed for this row and the
            ' code maps to a customer; the line copies the finished GL fields, note included, with
            ' auto allocation and invoice paid updates switched off.
            If (importCUSTOMERdetail) And hasLocalID(Of Customer.Dbmaster)(m.Acc) Then
                Dim dbd As New Customer.Dbdetail
                dbd.__DoAutoAllocate = False
                dbd.__DoUpdateInvoicePaid = False
                dbd.custno = getLocalID(Of Customer.Dbmaster)(m.Acc)
                dbd.dbdate = d.gldate
                dbd.debit = d.debit
                dbd.credit = d.credit
                dbd.auditno = d.auditno
                dbd.description = d.description
                dbd.reference = d.reference
                dbd.module_ = d.module_
                dbd.docrefno = d.docrefno
                dbd.nota = d.nota
                ddx.Save(dbd)
                historySaved = True
            End If
        ElseIf m.GDC = "C" Then
            d.accountno = ddx.Config.GL_Creditor_Control

            ' Supplier history follows the same rule: allowed for this row and mapped to a
            ' creditor. Per 1 rows dated in last year's period never reach here.
            If (importSUPPLIERdetail) And hasLocalID(Of Supplier.Crmaster)(m.Acc) Then
                Dim dbd As New Supplier.Crdetail
                dbd.creditorno = getLocalID(Of Supplier.Crmaster)(m.Acc)

                dbd.purdate = d.gldate
                dbd.debit = d.debit
                dbd.credit = d.credit
                dbd.auditno = d.auditno
                dbd.description = d.description
                dbd.reference = d.reference
                dbd.module_ = d.module_
                dbd.docrefno = d.docrefno
                dbd.nota = d.nota
                ddx.Save(dbd)
                historySaved = True
            End If
        End If


        ' The mapping is recorded when the GL line is saved, or when only a customer or supplier
        ' line is saved, so the row is not written again on the next run.
        If importGLdetail Then
            ddx.Save(d)
            setMapping(Of Gldetail)(localid, d.detailno)
        ElseIf historySaved Then
            setMapping(Of Gldetail)(localid, d.detailno)
        End If

    End Sub


    Public Overrides Sub Run(ddx As MelreDorContext)
        ' Nothing runs unless at least one of the three detail options is on; the GL and customer
        ' steps below are each gated again by their own option.
        If Not Importer.option_GLDetail _
            And Not Importer.option_CustomerDetail _
            And Not Importer.option_SupplierDetail Then Return

        ' Read from objects stored under these keys; Import needs both before the second pass
        ' delivers any row.
        _accperiodsThisYear = getObject(Of AccountingPeriods)("thisyear")
        _accperiodsLastYear = getObject(Of AccountingPeriods)("lastyear")

        ' ommiting first period, as we will concentrate on adjustments and not opening trailbalance,
        ' means that sales done prior to trail balance in first month of new year, will be ignored. 
        Dim authos As New HashSet(Of Integer)
        ' 1 is seeded because Import falls back to audit number 1 when a row has none.
        authos.Add(1)

        ' first just do the main reference doc entries
        Deliver("ACCTRN", Sub(ByRef bits() As String)
                              ' First pass only collects audit numbers; the HashSet drops repeats,
                              ' so each number is inserted once below.
                              Dim m As New ACCTRN
                              PastelPartner.FillStruct(bits, m)
                              authos.Add(m.Autonumber)
                          End Sub, True, True)

        ' The audit trail inserts run inside one save block closed by EndSave. Numbers already
        ' present are skipped. A primary or unique key violation from a duplicate insert is
        ' swallowed, while any other constraint error is rethrown.
        ddx.BeginSave(False, False, Nothing, Nothing)
        For Each autono As Integer In authos
            If Not ddx.Exists(Of melredor.Common.C_Audit_Trail)(autono) Then
                Dim d As New melredor.Common.C_Audit_Trail
                d.auditno = autono
                d.__forceInsert = True
                Try
                    ddx.Save(d)
                Catch ex As DatabaseConstraintException
                    If ex.Message.Contains("PRIMARY or UNIQUE KEY") Then
                        ' might appear twice in the ACCTRN, muted audit entries
                    Else : Throw
                    End If
                End Try
            End If
        Next
        ddx.EndSave(False)

        ' Second pass: each row goes to Import only after every audit number it can carry exists.
        DeliverP(ddx, "ACCTRN", Sub(tddx As MelreDorContext, ByRef bits() As String) Import(tddx, bits), True, False)


        If Importer.option_GLDetail Then

            Status("Pastel Previous Years Adjustment:calc summary")
            ' Summaries are recalculated first, then the income statement covers everything up to
            ' blasday.
            GLSummary.RunInConsole(ddx)

            Status("Pastel Previous Years Adjustment:calc incomestatement")

            ' blasday is the last day of the month holding the end of last year's period 12. The
            ' statement runs from one day after Date.MinValue up to it.
            Dim blasday As Date = DateLastDayOfMonth(_accperiodsLastYear.GetPeriod(12).End)
            Dim income As New IncomeStatement(Date.MinValue.AddDays(1), blasday, Nothing, 1000, Nothing, ddx, Nothing)
            income.MakeUnifiedList()

            Status("Pastel Previous Years Adjustment:make adjustment")
            ' Only a nonzero net profit before tax produces a journal.
            If income.NBPT_NettProfitBeforeTax <> 0 Then
                Dim adjjournal As New GL.Gl_Adjustmentjournal
                adjjournal.Init(ddx)
                adjjournal.description = "Pastel Before Last Year - End"

                Dim total As Decimal = 0

                Dim l As Gl_Adjustmentjournal_Detail


                ' Each account with a nonzero Amount_1 becomes a line: positive amounts debit,
                ' negative ones credit. total keeps the running debit minus credit.
                For Each entry In income.UnifiedList
                    If entry.AccountNo = Nothing Then Continue For
                    If entry.Amount_1 = Nothing Then Continue For

                    l = adjjournal.addLine
                    l.gldate = blasday
                    l.glaccno = entry.AccountNo
                    l.vattypeno = ddx.DefaultTaxSystem.NotApplicable().vatno

                    If entry.Amount_1 > 0 Then
                        l.debit = Math.Abs(entry.Amount_1)
                    Else
                        l.credit = Math.Abs(entry.Amount_1)
                    End If
                    total += l.debit - l.credit
                Next

                Dim retaccno As Integer
                ' Retained earnings use account code 5200000. The mapped account is used if one
                ' exists, else the account found by that code, else a new one created and saved
                ' here.
                If hasLocalID(Of Glaccount)("5200000") Then
                    retaccno = getLocalID(Of Glaccount)("5200000")
                Else
                    Dim retacc As Glaccount
                    retacc = Glaccount.FindByAccountcode(ddx, "5200000")
                    If retacc Is Nothing Then
                        retacc = New Glaccount
                        retacc.Init(ddx)
                        retacc.description = "Pastel Import Retained Earnings"
                        retacc.acctypeno = Glacctype.CapitalRetainedEarnings
                        retacc.vatdefaultno = ddx.DefaultTaxSystem.NotApplicable.vatno
                        retacc.accountcode = "5200000"
                        ddx.Save(retacc)
                    End If
                    retaccno = retacc.accountno
                End If

                l = adjjournal.addLine
                l.gldate = blasday
                l.glaccno = retaccno
                l.vattypeno = ddx.DefaultTaxSystem.NotApplicable().vatno

                ' The net profit goes to retained earnings, credited when positive and debited
                ' when negative.
                If income.NBPT_NettProfitBeforeTax > 0 Then
                    l.credit = Math.Abs(income.NBPT_NettProfitBeforeTax)
                Else
                    l.debit = Math.Abs(income.NBPT_NettProfitBeforeTax)
                End If
                total += l.debit - l.credit

                ' If the lines still do not net to zero, one more retained earnings line offsets
                ' the difference: a total of 0.01 adds a 0.01 credit, and -0.01 adds a 0.01 debit.
                If total <> 0 Then
                    ' fix rounding errors
                    Dim r As Gl_Adjustmentjournal_Detail = adjjournal.addLine
                    r.gldate = blasday
                    r.glaccno = retaccno
                    r.vattypeno = ddx.DefaultTaxSystem.NotApplicable().vatno
                    If total > 0 Then
                        r.credit = Math.Abs(total)
                    Else
                        r.debit = Math.Abs(total)
                    End If
                End If

                ' The journal header is saved before its detail lines.
                ddx.Save(adjjournal)
                adjjournal.Detail.Save(ddx)
            End If

            Status("Marking reconciled")
            ' This update marks every gldetail row in a reconcilable account, not only the rows
            ' imported in this run.
            ddx.runSQL("update gldetail SET reconciled=1 WHERE accountno in (select accountno from GLACCOUNT where RECONCILABLE=1)")

        End If

        If Importer.option_CustomerDetail Then

            ' Per-customer totals stored earlier under CustomerTotals are compared with each
            ' customer's age analysis as of today.
            Dim acustotals As PastelPartnerCustomer.CustomerTotals = getObject(Of PastelPartnerCustomer.CustomerTotals)("CustomerTotals")

            ' tdo is the last day of the month holding the end of last year's period 1; it dates
            ' every opening balance line.
            Dim tdo As Date = DateLastDayOfMonth(_accperiodsLastYear.GetPeriod(1).End)

            ' need to check the AGE ANALYSIS versus last period trailbalances
            Dim adjcustjournal As New Customer.Db_Journal
            adjcustjournal.Init(ddx)
            For Each custtotal As PastelPartnerCustomer.CustomerTotal In acustotals
                ' Codes with no matching customer are skipped.
                Dim cu As Customer.Dbmaster = Customer.Dbmaster.forDbCode(ddx, custtotal.Code)
                If cu Is Nothing Then Continue For
                Dim agedata = Customer.DbMasterExtended.AgeAnalysis(ddx, cu.custno, Today, Nothing, True)
                ' Example: a stored total of 1500 against an aged total of 1200 gives 300, booked
                ' as a debit. 1000 against 1200 gives a 200 credit. Equal amounts add no line.
                Dim outstanding As Decimal = custtotal.Total - agedata.b_total
                If outstanding <> 0 Then
                    Dim ljdetail As Customer.Db_Journal_Detail = adjcustjournal.addLine
                    ljdetail.customerno = cu.custno
                    ljdetail.description = $"Pastel Opening Balance {tdo:dd MMM yyyy}"
                    ljdetail.reference = ljdetail.description
                    ljdetail.transdate = tdo
                    ' The other side of each line is the account stored as import.balances.
                    ljdetail.glaccno = Importer.getObject(Of Glaccount)("import.balances").accountno
                    ljdetail.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
                    If outstanding > 0 Then
                        ljdetail.debit = Math.Abs(outstanding)
                    Else
                        ljdetail.credit = Math.Abs(outstanding)
                    End If
                End If
            Next
            ' Header first, then its detail lines, as with the GL journal.
            ddx.Save(adjcustjournal)
            adjcustjournal.Details.Save(ddx)
        End If

    End Sub


End Class
