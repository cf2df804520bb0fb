''' <summary>
''' Shared guard routines that throw InvalidBizException when a document may no longer be changed,
''' and SmartIntegrityFailException when posted ledger rows for an audit or invoice number are
''' inconsistent. The document checks locate the object by its own table, key column and primary key
''' through the MelreDorContext, and they read processing state from the database rather than from
''' the in-memory object. The audit checks query gldetail, stock detail and till rows and compare
''' totals or counts. AssertCheckAudit runs the GL balance and negative-entry checks together.
''' </summary>
Public Class BValidation

    Public Shared Sub HasBeenProcessedCheck(ddx As MelreDorContext, ob As DDbase)

        ' An unsaved object, with no key or a key of 0, has nothing stored yet, so the check
        ' passes.
        If ob.__primarykey Is Nothing OrElse ob.__primarykey = 0 Then Exit Sub
        Dim tt As String = ob.__table
        Dim pkname As String = ob.__pkcolname
        Dim pk As Object = ob.__primarykey

        ' A saved key that is missing from its table means the row was deleted.
        If Not ddx.Exists(tt, pkname, pk) Then
            Throw New InvalidBizException( _
                String.Format("Document#{0} has been deleted.", pk))
        End If

        ' Only objects that carry an auditno column are tested; the value is re-read from the
        ' table, and only a positive one blocks.
        If ob._ToDictionary.ContainsKey("auditno") Then
            Dim docAuditno As Integer? = _
                            ddx.getSQLvalueInt(String.Format("select auditno from {0} WHERE {1}=@pk", _
                                                             tt, _
                                                             pkname), New With {.pk = pk})
            If docAuditno.HasValue Then
                If docAuditno > 0 Then
                    Throw New InvalidBizException( _
                     String.Format("Document has been processed. auditno:{0}", docAuditno.Value))
                End If
            End If
        End If

        ' For each module from GL.Gldetail.ModulesFor, any GL row referencing this document with a
        ' non-null auditno blocks, even zero, unlike the positive-only test above.
        Dim chkmodules = GL.Gldetail.ModulesFor(ob)
        For Each s In chkmodules

            Dim test As Integer? =
             ddx.getSQLvalueInt("select auditno from GLDETAIL WHERE docrefno=@pk AND module = @modu", _
                                New With {.pk = pk, .modu = s})
            If test.HasValue Then
                Throw New InvalidBizException( _
                                       String.Format("Document has been processed. auditno:{0}", test))
            End If

        Next

    End Sub

    ''' <summary>
    ''' Same as the document-level auditno test in HasBeenProcessedCheck, but without the existence
    ''' check or the GL module lookup.
    ''' </summary>
    Public Shared Sub HasBeenProcessedCheckAuditPerDetail(ddx As MelreDorContext, ob As DDbase)

        If ob.__primarykey Is Nothing OrElse ob.__primarykey = 0 Then Exit Sub
        Dim tt As String = ob.__table
        Dim pkname As String = ob.__pkcolname
        Dim pk As Object = ob.__primarykey

        If ob._ToDictionary.ContainsKey("auditno") Then
            Dim docAuditno As Integer? = _
                            ddx.getSQLvalueInt(String.Format("select auditno from {0} WHERE {1}=@pk", _
                                                             tt, _
                                                             pkname), New With {.pk = pk})
            If docAuditno.HasValue Then
                If docAuditno > 0 Then
                    Throw New InvalidBizException( _
                     String.Format("Document has been processed. auditno:{0}", docAuditno.Value))
                End If
            End If
        End If
    End Sub

    Public Shared Sub AssertGLinBalance(ddx As MelreDorContext, auditno As Long)
        Dim glDifference = _
            ddx.getSQLvalueDecimal(String.Format("select sum(debit)-sum(credit) from gldetail where auditno = {0}", auditno))

        ' A missing value, as when SUM finds no rows, passes. Any nonzero difference fails; e.g.
        ' debits of 100.00 and credits of 99.99 report Diff=0.01.
        If Not glDifference.HasValue Then Exit Sub

        If glDifference.Value <> 0 Then

            Throw New SmartIntegrityFailException( _
                            String.Format("Debits/Credits do not match in GL! Diff={0:n2}", _
                                              glDifference))
        End If
    End Sub
    Public Shared Sub AssertStockEntryInBalance(ddx As MelreDorContext, auditno As Long)
        Dim stkgl As Decimal

        ' loadAccount must run before Account is read; only lines on Stock-type accounts count
        ' toward the GL side.
        Dim ll = ddx.AllWhereProp(Of GL.Gldetail)("auditno", auditno)
        stkgl = 0
        For Each gi In ll
            gi.loadAccount(False, False)
            If gi.Account.acctypeno = GL.Glacctype.Stock Then
                stkgl = stkgl + (gi.debit - gi.credit)
            End If
        Next

        Dim ll2 = ddx.AllWhereProp(Of Stock.Stdetail)("auditno", auditno)
        Dim stkst As Decimal = 0
        For Each _s In ll2
            stkst = stkst + (_s.debit - _s.credit)
        Next

        ' Needs exact equality between net GL stock movement and net stock detail movement for the
        ' audit, e.g. a GL stock debit of 100 against a stock detail debit of 100.
        If stkgl <> stkst Then
            Throw New SmartIntegrityFailException( _
                            "Debits/Credits do not match in GL and StDetail!")
        End If
    End Sub

    Public Shared Sub AssertNoDuplicateInvoiceNoInInvTillTrans(ddx As MelreDorContext,
                                                               invoiceno As Integer)
        Dim tillRowCount = _
            ddx.getSQLvalueDecimal(String.Format("select count(*) from INV_TILL_TRANSACTION where invoiceno = {0}", invoiceno))
        ' Only exactly one row passes; zero rows also fail, so this succeeds only after the till
        ' row for the invoice has been written.
        If tillRowCount <> 1 Then
            Throw New SmartIntegrityFailException( _
                            "Process would create duplicate entry in cash up!")
        End If

    End Sub


    Public Shared Sub AssertNoInvalidEntriesGL(ddx As MelreDorContext, auditno As Long)

        Dim negativeRowCount = _
            ddx.getSQLvalueDecimal(String.Format("select count(*) from gldetail where auditno = {0} and (debit < 0 or credit < 0)", auditno))

        ' A single negative debit or credit on the audit is enough to fail.
        If negativeRowCount <> 0 Then

            Throw New SmartIntegrityFailException( _
                            "Negative Debits/Credits detected!")
        End If

    End Sub


    Public Shared Sub AssertVATEntries(ddx As MelreDorContext, auditno As Integer)

        Dim ll = ddx.AllWhereProp(Of GL.Gldetail)("auditno", auditno)

        Dim _expectedamt As Decimal
        Dim _actualamt As Decimal

        _expectedamt = 0
        _actualamt = 0
        ' Expected tax sums vatamount over every line; posted tax is the net credit on the
        ' control, input and output VAT accounts. E.g. a line with vatamount 15 and the output
        ' account credited 15 gives a difference of 0.
        For Each gi In ll
            If gi.vatamount <> 0 Then
                _expectedamt = _expectedamt + gi.vatamount
            End If

            If gi.accountno = ddx.Config.GL_VAT_Control Or _
                gi.accountno = ddx.Config.GL_VAT_Input Or _
                    gi.accountno = ddx.Config.GL_VAT_Output Then
                _actualamt = _actualamt + (gi.credit - gi.debit)
            End If
        Next

        Dim _diff As Decimal = _
            Math.Abs(_expectedamt - _actualamt)
        ' Differences up to 0.01 pass, absorbing rounding between line tax and posted tax.
        If _diff > 0.01 Then
            Throw New SmartIntegrityFailException( _
                            String.Format("Tax Inconsistant Amt:{0:n4} Posted:{1:n4}", _expectedamt, _actualamt))
        End If
    End Sub


    Public Shared Sub AssertCheckAudit(ddx As MelreDorContext, auditno As Long)

        ' Balance runs first, so an unbalanced audit is reported before any negative entries.
        BValidation.AssertGLinBalance(ddx, auditno)
        BValidation.AssertNoInvalidEntriesGL(ddx, auditno)

    End Sub

End Class
