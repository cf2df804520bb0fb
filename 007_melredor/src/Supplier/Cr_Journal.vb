' Supplier journal header that owns its detail lines and posts them to the general ledger. Process
' validates the journal, then inside one save transaction takes an audit number and writes rows
' for each line: a creditor-control GL row, a creditor-ledger row, an optional VAT row, and a
' contra row unless the line is all VAT. A contra row on the cash control account also gets a till
' transaction. The journal is marked completed with that audit number only after all lines post.
' Reverse clears completion and deletes the audit trail record, and it refuses once VAT has been
' reconciled.
Imports melredor.DD
Imports melredor.GL
Imports AppCore.Utils.Data
Imports melredor.Invoice

Namespace Supplier
Public Class Cr_Journal
	Inherits DD.Supplier.Cr_Journal

    Public WithEvents Details As MelreDorDetailBindingList(Of Cr_Journal, Cr_Journal_Detail)

    Public Sub New()
        Details = New MelreDorDetailBindingList(Of Cr_Journal, Cr_Journal_Detail)("crjrnlno", Me, Nothing)
    End Sub

    ''' <summary>
    ''' Stops at the first failing line and copies its error and list index, so callers can point at
    ''' the bad row; an empty journal fails with no index.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        _errdetailidx = Nothing
        If Details.Count = 0 Then
            _error = "No journal lines"
            Return False
        End If
        For Each l As Cr_Journal_Detail In Details
            l.isValid()
            If Not String.IsNullOrEmpty(l.Error) Then
                _error = l.Error
                _errdetailidx = Details.IndexOf(l)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The line gets this journal's context because Cr_Journal_Detail.isValid reads the not-post
    ''' date settings through it.
    ''' </summary>
    Public Function addLine() As Cr_Journal_Detail
        Dim l As New Cr_Journal_Detail
        l.Init(_ddx)
        Details.Add(l)
        Return l
    End Function

    ''' <summary>
    ''' Only a completed journal with a non-zero audit number can be reversed, and never after a VAT
    ''' report has reconciled that audit number.
    ''' </summary>
    Public Sub Reverse(ddx As MelreDorContext)
        If Not completed Then
            Throw New InvalidBizException("Not Completed")
        End If
        If auditno Is Nothing OrElse auditno = 0 Then
            Throw New InvalidBizException("No AuditNo")
        End If

        If GL.Gldetail.IsAuditNoVatReconciled(ddx, auditno) Then
            Throw New InvalidBizException("Vat Report done for this auditno - can't change/delete")
        End If

        ' Kept locally so the catch block can restore completed and auditno on the object after
        ' the rollback.
        Dim an As Long = auditno
        Try
            ddx.BeginSave(False, False, Nothing, Nothing)
            Dim audt As Common.C_Audit_Trail = ddx.Load(Of Common.C_Audit_Trail)(an)
            completed = False
            auditno = 0
            ddx.Save(Me)
            ddx.Delete(audt)
            ddx.EndSave(False)
        Catch ex As Exception
            ddx.RollbackTransaction()
            completed = True
            auditno = an
            Throw
        End Try
    End Sub


    Public Sub Process(ddx As MelreDorContext)
        Dim glamount As Decimal

        If completed Then Throw New InvalidBizException("Can't post a completed batch")
        If Not isValid() Then
            Throw New InvalidBizException(_error)
        End If
        BValidation.HasBeenProcessedCheck(ddx, Me)

        Dim costamount As Decimal
        ' Payments (jtype P) post under module SPAY; all other types post under SJ.
        Dim module_ As String = If(jtype = "P", "SPAY", "SJ")

        ddx.Save(Me)
        Details.Save(ddx)

        Try
        ddx.BeginSave(False, False, Nothing, Nothing)
        Dim an As Integer = ddx.getAuditNo(Nothing)

        ' The first GL row for each line goes to the creditor control account from config
        ' gl.acc.crcontrol, carrying the line's own debit and credit, and the creditor-ledger row
        ' below mirrors it.
        Dim debtcontrol As Integer = ddx.Config.getConfigInt("gl.acc.crcontrol")
        For Each l As Cr_Journal_Detail In Details
            ' Rounded before any row copies them; the rounded lines are saved again after the
            ' loop.
            l.debit = AppCore.Utils.SmartRound(l.debit, 2)
            l.credit = AppCore.Utils.SmartRound(l.credit, 2)
            l.vatamount = AppCore.Utils.SmartRound(l.vatamount, 2)

            Dim glt As New Gldetail
            glt.auditno = an
            glt.branchno = branchno
            glt.projectno = projectno
            glt.credit = l.credit
            glt.debit = l.debit
            glt.description = l.description
            glt.reference = l.reference
            glt.docrefno = crjrnlno
            glt.gldate = l.transdate
            glt.createdate = DateTime.Now
            glt.nota = l.note
            glt.module_ = module_
            glt.dbcrno = l.supplierno
            glt.vatno = Nothing
            glt.accountno = debtcontrol
            ddx.Save(glt)


            Dim cr As New Crdetail
            cr.auditno = an
            cr.branchno = branchno
            cr.credit = l.credit
            cr.debit = l.debit
            cr.description = l.description
            cr.reference = l.reference
            cr.editdate = DateTime.Now
            cr.purdate = l.transdate
            cr.nota = l.note
            cr.module_ = module_
            cr.creditorno = l.supplierno
            cr.docrefno = crjrnlno
            ddx.Save(cr)

            ' These start as the line's credit and debit. VAT is taken off the non-zero side, and
            ' the contra row posts what is left with its sides swapped against the control row.
            costamount = l.credit
            glamount = l.debit

            ' Payments carry no VAT: the zeroed amount is saved and the VAT block is skipped.
            If isPayment Then
                l.vatamount = 0.0
                ddx.Save(l)
            End If

            l.loadVattype(False, False)
            ' Example: debit 115 with VAT 15 gives vatside 15, glamount 100 and a VAT row
            ' crediting 15. Credit 115 instead gives accside 15, costamount 100 and a VAT row
            ' debiting 15. Either way, control 115 balances contra 100 plus VAT 15.
            If l.Vattype.rate_per > 0 And l.vatamount > 0 Then
                Dim vatside As Decimal = 0
                Dim accside As Decimal = 0
                If l.debit > l.credit Then
                    vatside = l.vatamount
                Else
                    accside = l.vatamount
                End If
                glamount -= vatside
                costamount -= accside
                'Create only the vat side of the account.
                Dim vatl As New Gldetail

                vatl._ddx = ddx
                vatl.accountno = l.Vattype(ddx)
                vatl.auditno = an
                vatl.branchno = branchno
                vatl.projectno = projectno
                vatl.credit = vatside
                vatl.debit = accside
                vatl.description = "VAT:" & l.description
                vatl.reference = l.reference
                vatl.docrefno = crjrnlno
                vatl.dbcrno = l.supplierno
                vatl.gldate = l.transdate
                vatl.nota = l.note
                vatl.module_ = module_
                vatl.vatno = Nothing

                ' g is zero when the whole amount is VAT, e.g. debit 15 with VAT 15. Only then
                ' does the VAT row carry the VAT type and a VAT amount (positive for a debit line,
                ' negative for a credit), because no contra row follows.
                Dim g As Decimal = costamount + glamount
                If g = 0 Then ' This means that the account side line equals the VAT so.
                    vatl.vatno = l.vattypeno
                    If vatl.Vat.identification = "I" Then
                        If l.debit > l.credit Then vatl.vatamount = Math.Abs(l.vatamount) Else vatl.vatamount = Math.Abs(l.vatamount) * -1
                    Else
                        If l.debit > l.credit Then vatl.vatamount = Math.Abs(l.vatamount) Else vatl.vatamount = Math.Abs(l.vatamount) * -1
                    End If
                End If
                ddx.Save(vatl)
            End If


            If costamount + glamount = 0 Then
                ' Don't save GL line - only cost line as per parent when crediting a supplier with 0
            Else
                Dim l2 As New Gldetail
                l2._ddx = ddx
                l2.auditno = an
                l2.branchno = branchno
                l2.projectno = projectno
                ' Sides swap: the net debit is credited and the net credit debited, on the line's
                ' GL account with its VAT type.
                l2.credit = glamount
                l2.debit = costamount
                l2.description = l.description
                l2.reference = l.reference
                l2.docrefno = crjrnlno
                l2.gldate = l.transdate
                l2.nota = l.note
                l2.module_ = module_
                l2.vatno = l.vattypeno
                l2.vatamount = l.vatamount
                l2.dbcrno = l.supplierno
                l2.accountno = l.glaccno
                l2.loadVat(False, False)
                ' A net debit line gets a positive VAT amount and a net credit line a negative
                ' one; debit 115 with VAT 15 gives +15.
                If l2.Vat.identification = "I" Then
                    If glamount > costamount Then l2.vatamount = Math.Abs(l.vatamount) Else l2.vatamount = Math.Abs(l.vatamount) * -1
                Else
                    If glamount > costamount Then l2.vatamount = Math.Abs(l.vatamount) Else l2.vatamount = Math.Abs(l.vatamount) * -1
                End If

                ddx.Save(l2)
                ' Create Cashbook Footprints
                Dim cbc_till As Integer = ddx.Config.getConfigInt("gl.acc.cashcontrol")
                If l2.accountno = cbc_till Then
                    Dim imtt As New Inv_Till_Transaction
                    imtt.Init(ddx)
                    imtt.auditno = an
                    imtt.tillno = Inv_Tillno.GetTillNoForActiveUserOrMachine(ddx)

                    ' Cash in is positive and cash out negative: debit 100 gives 100, credit 100
                    ' gives -100.
                    If l2.debit > l2.credit Then
                        imtt.amount_cash = l2.debit
                    Else
                        imtt.amount_cash = l2.credit * -1
                    End If
                    imtt.total = imtt.amount_cash
                    imtt.transaction_date = l2.gldate
                    imtt.branchno = branchno
                    imtt.projectno = projectno
                    ddx.Save(imtt)
                End If
            End If
        Next
        ' Completion is set only once every line has posted, and AssertCheckAudit runs on the new
        ' audit number before EndSave.
        auditno = an
        completed = True
        ddx.Save(Me)
        Details.Save(ddx)
        BValidation.AssertCheckAudit(ddx, auditno)
        ddx.EndSave(False)
        Catch ex As Exception
            ' Clears the in-memory completion so the journal can be processed again after the
            ' rollback.
            ddx.RollbackTransaction()
            completed = False
            auditno = Nothing
            Throw
        End Try


    End Sub

    Public ReadOnly Property isPayment As Boolean
        Get
            Return jtype = "P"
        End Get
    End Property

    ''' <summary>
    ''' A completed journal is never empty; otherwise it is empty when it has no lines or only empty
    ''' lines.
    ''' </summary>
    Public Function isEmpty() As Boolean
        If completed Then Return False
        For Each l As Cr_Journal_Detail In Details
            If Not l.isEmpty Then Return False
        Next
        Return True
    End Function

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        branchno = ddx.DefaultBranchNo
        description = "s" & DateTime.Today.ToString("dd-MM-yyyy")
        jtype = "A"
        edituserno = ddx.ActiveUserNo
        Details.NewMaster()
    End Sub

    ''' <summary>
    ''' Rows are collected first and deleted in a second pass, so Details is not changed while it is
    ''' being enumerated.
    ''' </summary>
    Public Sub removeEmptyRows()
        Dim tr As Cr_Journal_Detail
        Dim adel As New ArrayList
        For Each tr In Details
            If tr.isEmpty Then
                adel.Add(tr)
            End If
        Next
        For Each tr In adel
            Details.DeleteItem(_ddx, tr)
        Next
    End Sub


    ''' <summary>
    ''' Empty lines and lines without a GL account or VAT type are skipped. Each other line becomes
    ''' one row keyed by column heading, with Supplier Code only when a supplier is set.
    ''' </summary>
    Public Sub ExportToXLSX(fn As String)
        Dim l As New List(Of Dictionary(Of String, Object))
        For Each dl As Cr_Journal_Detail In Details
            If dl.isEmpty Then
                Continue For
            End If
            If dl.glaccno Is Nothing Then
                Continue For
            End If
            If dl.vattypeno Is Nothing Then
                Continue For
            End If
            Dim row As New Dictionary(Of String, Object)
            row.Add("Date", dl.transdate)
            If dl.supplierno IsNot Nothing Then
                row.Add("Supplier Code", dl.Supplier.crcode)
            End If
            If dl.glaccno IsNot Nothing Then
                row.Add("GL Account", dl.Glacc.c_path)
            End If
            row.Add("Description", dl.description)
            row.Add("Reference", dl.reference)
            row.Add("Debit", dl.debit)
            row.Add("Credit", dl.credit)
            If dl.vattypeno IsNot Nothing Then
                row.Add("Tax Code", dl.Vattype.vatkode)
            End If
            row.Add("Tax Amount", dl.vatamount)
            row.Add("Note", dl.note)
            l.Add(row)
        Next

        AppCore.XLSWriter.WriteRSToXLS(fn, l, Nothing)
    End Sub

    ''' <summary>
    ''' Nothing when no edit user is set; otherwise the loaded user's employee code.
    ''' </summary>
    Public ReadOnly Property EditUserEmpCode As String
        Get
            If edituserno IsNot Nothing Then
                loadEdituser(False, False)
                Return Edituser.empcode
            End If
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Stamps the active user and current time whenever a modified journal is about to be saved.
    ''' </summary>
    Private Sub Cr_Journal_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        edituserno = _ddx.ActiveUserNo
        editdate = DateTime.Now
    End Sub

    ''' <summary>
    ''' Deletion runs the same HasBeenProcessedCheck that Process runs before posting.
    ''' </summary>
    Private Sub Cr_Journal_BeforeDelete() Handles Me.BeforeDelete
        BValidation.HasBeenProcessedCheck(_ddx, Me)
    End Sub
End Class
End Namespace
