' A bank detail is one line that splits a bank transaction and settles it in one of two ways.
' Associate links it to a GL entry that already exists and marks that entry reconciled. Process
' posts new GL rows instead: a bank row, a contra row, an optional VAT row and a customer or
' supplier ledger row. All of them share one audit number, which is stored in match_auditno.
' ReverseAndDelete undoes either path and deletes the line. LoadGlDetails then
' AutoFillExistingGLDetailno suggest a matching existing entry, while PropertyChanged keeps the
' amount and VAT type in step and the image members bind Gl_Image rows to the detail.
Imports melredor.Common
Imports DDbase
Imports System.ComponentModel
Imports FuzzyStrings

Namespace GL

    Public Class Gl_Bank_Detail
        Inherits melredor.DD.GL.Gl_Bank_Detail
        Implements IDetailObject(Of Gl_Bank_Transaction), IHasDocImage, IHasDocImageHelperSupport

        ''' <summary>
        ''' Child image rows keyed on bankdetailno, with this detail as their parent.
        ''' </summary>
        Public WithEvents Images As New MelreDorDetailBindingList(Of Gl_Bank_Detail, Gl_Image)("bankdetailno", Me)

        ''' <summary>
        ''' Set to True by Gl_Bank_Matchrule.GetTemplate.
        ''' </summary>
        Public Property __FromRuleMatch As Boolean = False

        Public Sub Init(ByVal ddx As MelreDorContext, ByVal trans As Gl_Bank_Transaction)
            _ddx = ddx
            ' Default reference is "S/" followed by the transaction date as formatted by
            ' date2string.
            reference = String.Format("S/{0}", AppCore.Utils.date2string(trans.datum))
            setBanktrans(trans)
        End Sub

        Public Sub setParent(ByVal ob As Gl_Bank_Transaction) Implements IDetailObject(Of Gl_Bank_Transaction).setParent
            setBanktrans(ob)
        End Sub

        Private Sub Gl_Bank_Detail_AfterSave() Handles Me.AfterSave
            ' Recomputes the parent's reconciled state after each save, but only when the parent
            ' is already loaded.
            If isloadedBanktrans() Then
                Banktrans.UpdateReconciled()
            End If
        End Sub

        Public ReadOnly Property Processed As Boolean
            Get
                ' An unsaved line (bankdetailno 0) never counts as processed, even when a link or
                ' audit number is already set.
                If bankdetailno = 0 Then Return False
                If existing_gldetailno.HasValue Then Return True
                If match_auditno.HasValue Then Return True
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Contra and VAT split; written only by Calc and read by Process when building GL and
        ''' ledger rows.
        ''' </summary>
        Private Property contraDebit As Decimal
        Private Property contraCredit As Decimal
        Private Property vatDebit As Decimal
        Private Property vatCredit As Decimal

        ''' <summary>
        ''' Positive amounts are money in: the bank side is debited and the VAT and contra sides
        ''' credited; otherwise the reverse. VAT is rounded to 2 decimals and the contra takes the
        ''' remainder so bank equals contra plus VAT. E.g. amount 115 with amountFromInclusive
        ''' giving 15 yields debit 115, vatCredit 15, contraCredit 100; amount -115 yields credit
        ''' 115, vatDebit 15, contraDebit 100. Zero amount takes the Else branch with everything 0.
        ''' </summary>
        Public Sub Calc() 'calculates vat and contraamounts etc
            If vattypeno.HasValue Then
                loadVattype()
                Dim amt As Decimal = Vattype.amountFromInclusive(amount)
                vatamount = amt
            Else
                vatamount = 0D
            End If

            debit = 0D
            credit = 0D
            contraDebit = 0D
            contraCredit = 0D
            vatDebit = 0D
            vatCredit = 0D

            If amount > 0 Then
                debit = Math.Abs(amount)
                vatCredit = AppCore.Utils.SmartRound(Math.Abs(vatamount), 2) 'should always be on credit side
                contraCredit = debit - vatCredit
            Else
                credit = Math.Abs(amount)
                vatDebit = AppCore.Utils.SmartRound(Math.Abs(vatamount), 2) 'should always be on credit side
                contraDebit = credit - vatDebit
            End If

        End Sub


        Public Class HasExistingGLEntryBeenUseElsewhereResult
            Public IsUsed As Boolean
            Public Explaination As String
        End Class

        ''' <summary>
        ''' Looks up other bank details holding the same existing_gldetailno; only the first hit is
        ''' described in Explaination, and without a link the result is simply not used.
        ''' </summary>
        Public Function HasExistingGLEntryBeenUseElsewhere(ddx As MelreDorContext) As HasExistingGLEntryBeenUseElsewhereResult
            Dim res As New HasExistingGLEntryBeenUseElsewhereResult
            If Not existing_gldetailno.HasValue Then
                res.IsUsed = False
                Return res
            End If
            Dim qry As New MelreDorQuery(Of Gl_Bank_Detail)(ddx)
            qry.AddWhere("existing_gldetailno", existing_gldetailno)
            qry.Run()

            If qry.List.Count > 0 Then
                Dim usedbm = qry.List.First 'only take first
                res.IsUsed = True
                res.Explaination = String.Format("Already used by #{0} {1:d} {2}", usedbm.bankdetailno_NiceID, usedbm.Banktrans.datum, usedbm.description)
            Else
                res.IsUsed = False
            End If
            Return res
        End Function

        ''' <summary>
        ''' Shares its first three checks with Process; the single-target, amount, branch and
        ''' bank-account checks are enforced only in Process.
        ''' </summary>
        Public Overloads Function isValid() As Boolean
            ClearErrors()

            If existing_gldetailno.HasValue Then
                SetColumnError("", "Existing GL Detail Selected")
                Return False
            ElseIf match_auditno.HasValue Then
                SetColumnError("", "Already Processed")
                Return False
            ElseIf Not glaccountno.HasValue And Not customerno.HasValue And Not supplierno.HasValue Then
                SetColumnError("", "GL Account or Supplier or Customer Required")
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Acts only when an existing GL detail is selected; otherwise it does nothing. Its saves
        ''' are not wrapped in BeginSave/EndSave.
        ''' </summary>
        Public Sub Associate(ddx As MelreDorContext)
            If existing_gldetailno.HasValue Then
                'from bm 
                'have to save bmdetail because it will save gl image as well and we need that audit trail
                ddx.Save(Me)
                loadExisting_Gldetail()
                Existing_Gldetail.reconciled = True
                ' E.g. transaction nota "Rent", bankdetailno 12, banktransno 5 gives "Rent
                ' BMDM#12T5".
                Existing_Gldetail.nota = String.Format("{0} BMDM#{1}T{2}", Banktrans.nota, bankdetailno, banktransno)
                ddx.Save(Existing_Gldetail)


                'update any gl & data images to newly created gldetail
                Gl_Image.UpdateAuditno(ddx, Me, Existing_Gldetail.auditno)
                Gl_Image.UpdateAuditno(ddx, Banktrans, Existing_Gldetail.auditno)

            End If
        End Sub
        ''' <summary>
        ''' All validation throws happen before BeginSave, so a rejected line writes nothing.
        ''' </summary>
        Public Sub Process(ddx As MelreDorContext)
            If existing_gldetailno.HasValue Then
                Throw New InvalidBizException("Existing GL Detail Selected")
            ElseIf match_auditno.HasValue Then
                Throw New InvalidBizException("Already Processed")
            ElseIf Not glaccountno.HasValue And Not customerno.HasValue And Not supplierno.HasValue Then
                Throw New InvalidBizException("GL Account or Supplier or Customer Required")
            End If

            Dim chx As Integer = 0
            If glaccountno.HasValue Then chx += 1
            If customerno.HasValue Then chx += 1
            If supplierno.HasValue Then chx += 1
            ' Exactly one target must be set; the earlier check already rejects none, so chx is 1
            ' from here on.
            If chx > 1 Then Throw New InvalidBizException("Only One Of GL Account or Supplier or Customer Can Be Selected")
            If amount = 0 Then Throw New InvalidBizException("Amount Required")
            If Not branchno.HasValue Then Throw New InvalidBizException("Branch Required")
            loadBanktrans()
            Banktrans.loadBank()
            If Not Banktrans.Bank.glaccountno.HasValue Then Throw New InvalidBizException("Bank GL Account Required")
            If glaccountno.HasValue Then
                ' Blocks posting the contra to the bank's own GL account.
                If glaccountno.Value = Banktrans.Bank.glaccountno.Value Then Throw New InvalidBizException("GL Account same as Bank account")
                If Not Glaccount.allowpost Then Throw New InvalidBizException("Not allowed to post to this account")
            End If

            Dim module_ As String = "BMD" 'BMD?

            Dim nreference As String = reference

            ' Must run before the rows below are built, since they read debit, credit and the
            ' private contra and VAT amounts.
            Calc()

            Try
                ' Every save up to EndSave belongs to one unit; any exception goes to the Catch,
                ' which rolls back.
                ddx.BeginSave()
                'first save bank detail rec
                ddx.Save(Me)

                'create audit no
                Dim audit As Long = ddx.getAuditNo(module_, bankdetailno)

                'create nota text
                Dim _nota As String = ""
                If Not String.IsNullOrEmpty(Banktrans.nota) Then
                    _nota &= Banktrans.nota & " "
                End If
                ' Placeholders are swapped: transaction nota "Rent", bankdetailno 12, amount 500
                ' give "Rent Total: 500 Match #12".
                _nota &= String.Format("Total: {1} Match #{0}", bankdetailno, Banktrans.amount)

                'create gldetail rec for bank 
                Dim bankgl As New Gldetail
                ' The bank row carries the full amount on one side; the contra and VAT rows carry
                ' the opposite side, so the audit balances.
                bankgl.auditno = audit
                bankgl.branchno = branchno
                bankgl.projectno = projectno
                bankgl.credit = credit
                bankgl.debit = debit
                bankgl.description = description
                bankgl.reference = nreference
                bankgl.module_ = module_
                bankgl.docrefno = bankdetailno
                bankgl.gldate = Banktrans.datum
                bankgl.accountno = Banktrans.Bank.glaccountno
                ' Only the bank row is marked reconciled, as it sits on the bank's GL account.
                bankgl.reconciled = True
                bankgl.nota = _nota
                ddx.Save(bankgl)

                'create gldetail rec contra 
                Dim contragl As New Gldetail
                contragl.auditno = audit
                contragl.branchno = branchno
                contragl.projectno = projectno
                contragl.credit = contraCredit
                contragl.debit = contraDebit
                contragl.description = description
                contragl.reference = nreference
                contragl.module_ = module_
                contragl.docrefno = bankdetailno
                contragl.gldate = Banktrans.datum
                ' The contra goes to the chosen GL account or to the debtor or creditor control
                ' account from config; the checks above guarantee exactly one branch applies.
                If glaccountno.HasValue Then
                    contragl.accountno = glaccountno
                ElseIf customerno.HasValue Then
                    contragl.accountno = ddx.Config.GL_Debtor_Control
                ElseIf supplierno.HasValue Then
                    contragl.accountno = ddx.Config.GL_Creditor_Control
                End If
                contragl.vatno = vattypeno
                contragl.vatamount = vatamount
                contragl.nota = _nota

                ddx.Save(contragl)

                ' No VAT row is written without a VAT type or with zero VAT; then the contra
                ' already carries the full amount, since Calc leaves the VAT sides at 0.
                If vattypeno.HasValue AndAlso vatamount <> 0 Then
                    'should we use listener object here ? hmm
                    'may be affected by tax rate changes
                    'lets save vat entry anyway 


                    loadVattype()
                    Dim vatgl As New Gldetail
                    vatgl.accountno = Vattype(ddx)
                    vatgl.auditno = audit
                    vatgl.branchno = branchno
                    vatgl.projectno = projectno
                    vatgl.debit = vatDebit
                    vatgl.credit = vatCredit
                    vatgl.description = String.Format("VAT: {0}", description)
                    vatgl.reference = nreference
                    vatgl.docrefno = bankdetailno
                    vatgl.gldate = Banktrans.datum
                    vatgl.module_ = module_
                    vatgl.nota = _nota

                    ddx.Save(vatgl)
                End If

                ' Runs after all GL rows exist and before the ledger rows; if it throws, the Catch
                ' rolls the whole posting back.
                BValidation.AssertCheckAudit(ddx, audit)


                ' The sub-ledger row mirrors the contra amounts so the customer or supplier
                ' balance follows the control account posting.
                If customerno.HasValue Then 'flow thru to customer dbdetail
                    Dim cdbdetail As New Customer.Dbdetail
                    cdbdetail.auditno = audit
                    cdbdetail.branchno = branchno
                    cdbdetail.projectno = projectno
                    cdbdetail.credit = contraCredit
                    cdbdetail.debit = contraDebit
                    cdbdetail.description = description
                    cdbdetail.reference = nreference
                    cdbdetail.editdate = Date.Now
                    cdbdetail.dbdate = Banktrans.datum
                    cdbdetail.module_ = module_
                    cdbdetail.custno = customerno
                    cdbdetail.docrefno = bankdetailno
                    cdbdetail.empno = ddx.ActiveUser.empno
                    cdbdetail.usereditno = ddx.ActiveUser.empno
                    cdbdetail.clerkno = ddx.ActiveUser.empno
                    cdbdetail.nota = _nota

                    ddx.Save(cdbdetail)

                ElseIf supplierno.HasValue Then
                    Dim crdetail As New Supplier.Crdetail
                    crdetail.auditno = audit
                    crdetail.branchno = branchno
                    crdetail.credit = contraCredit
                    crdetail.debit = contraDebit
                    crdetail.description = description
                    crdetail.reference = nreference
                    crdetail.editdate = Date.Now
                    crdetail.purdate = Banktrans.datum
                    crdetail.module_ = module_
                    crdetail.creditorno = supplierno.Value
                    crdetail.docrefno = bankdetailno
                    crdetail.usereditno = ddx.ActiveUser.empno
                    crdetail.nota = _nota

                    ddx.Save(crdetail)
                End If

                ' Set before the image update and the second save so the stored record carries the
                ' audit number, making Processed true.
                match_auditno = audit

                'update any gl & data images to newly created gldetail
                Gl_Image.UpdateAuditno(ddx, Me, audit)
                Gl_Image.UpdateAuditno(ddx, Banktrans, audit)
                ddx.Save(Me)

                ddx.EndSave()

            Catch ex As Exception
                ddx.RollbackTransaction()
                ' Clears the in-memory audit number so the object does not look processed after a
                ' rollback.
                match_auditno = Nothing
                AppCore.Utils.PreserveStackTrace(ex)
                Throw
            End Try


        End Sub
        ''' <summary>
        ''' Un-reconciles a linked entry first and saves that immediately; if the audit trail then
        ''' refuses deletion, the exception leaves that change saved while this line and its images
        ''' stay. None of it runs inside BeginSave/EndSave.
        ''' </summary>
        Public Sub ReverseAndDelete(ddx As MelreDorContext)
            If existing_gldetailno.HasValue Then
                'un reconcile existing gl detail
                If existing_gldetailno.HasValue Then
                    loadExisting_Gldetail()
                    Existing_Gldetail.reconciled = False
                    Existing_Gldetail.nota = ""
                    ddx.Save(Existing_Gldetail)
                End If
            End If
            If match_auditno.HasValue Then
                'remove existing gldetail rec and delete audit trail 
                Dim ct As C_Audit_Trail.CanDeleteResult = C_Audit_Trail.CanDeleteBMan(ddx, match_auditno)
                ' CanDeleteBMan decides whether the posted audit may go; its Reason becomes the
                ' exception message.
                If Not ct.CanDelete Then Throw New InvalidBizException(ct.Reason)
                ddx.Delete(ddx.Load(Of C_Audit_Trail)(match_auditno))
            End If

            'update any gl & data images NOT to newly created gldetail but orig
            Dim nidx As Integer? = Nothing
            ' Passing a Nothing audit number detaches the images from the posted or linked entry.
            Gl_Image.UpdateAuditno(ddx, Me, nidx)
            Gl_Image.UpdateAuditno(ddx, Banktrans, nidx)

            ddx.Delete(Me)

        End Sub

        Private Sub Gl_Bank_Detail_BeforeDelete() Handles Me.BeforeDelete

        End Sub
        Private Sub Gl_Bank_Detail_BeforeSave() Handles Me.BeforeSave
            ' Every saved line must belong to a bank transaction.
            If Not banktransno.HasValue Then Throw New InvalidBizException("Bank Transaction Required")
        End Sub

        Private Sub Gl_Bank_Detail_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "glaccountno" Then
                If glaccountno.HasValue Then
                    loadGlaccount()
                    ' Same rule as on Gl_Bank_Matchrule: a new account replaces the VAT type with
                    ' the account's default.
                    vattypeno = Glaccount.vatdefaultno
                End If
            ElseIf e.PropertyName = "existing_gldetailno" Then
                If existing_gldetailno.HasValue Then
                    loadExisting_Gldetail()
                    existing_auditno = Existing_Gldetail.auditno
                    ' Amount takes the linked entry's signed value; e.g. debit 0, credit 200 gives
                    ' -200.
                    amount = Existing_Gldetail.debit - Existing_Gldetail.credit
                Else
                    existing_auditno = Nothing
                    amount = 0D
                    ' Unlinking resets the amount to what remains unallocated on the transaction;
                    ' e.g. total 1000 and details summing 700 give 300.
                    amount = Banktrans.amount - Banktrans.DetailAmountSum()
                End If
            End If
        End Sub

#Region "existing gl detail logic: suggest record"
        ''' <summary>
        ''' Filled by LoadGlDetails; AutoFillExistingGLDetailno reads it, so LoadGlDetails must run
        ''' first.
        ''' </summary>
        Public Property GLDetailList As MelreDorBindingList(Of Queries.gl_detail_lookup) = Nothing

        Public Sub LoadGlDetails(ddx As MelreDorContext)
            Dim qry As New Queries.gl_detail_lookup_qry(ddx)
            qry._advanced_mode = True
            If Banktrans.datum.HasValue Then
                ' Candidate window is the transaction date plus or minus the configured number of
                ' days, e.g. range 3 covers D-3 to D+3.
                Dim dayrange As Integer = ddx.Config.getConfigInt("gl.bankmanager.existing_day_range")
                qry.AddWhereBetweenDates("gldate", Banktrans.datum.Value.AddDays(-dayrange), Banktrans.datum.Value.AddDays(dayrange))
            End If

            'match amount
            If amount <> 0D Then
                ' Signed amount within 5 either way, bounds excluded; e.g. amount 100 keeps values
                ' strictly between 95 and 105.
                qry.AddWhereCustom("(debit-credit)", "largerthan", ">", amount - 5D)
                qry.AddWhereCustom("(debit-credit)", "smallerthan", "<", amount + 5D)
            End If
            qry.AddWhere("GLDETAIL.accountno", Banktrans.Bank.glaccountno)
            ' Excludes rows posted by Process itself, whose module is "BMD".
            qry.AddWhereCustom("gldetail.MODULE", "tmod", "<>", "BMD")

            ' Hides GL rows already claimed by any bank detail, but a saved line keeps its own
            ' current link in the list.
            If existing_gldetailno.HasValue And bankdetailno <> 0 Then
                qry.AddCustomWhere(String.Format("( (GLDETAIL.detailno NOT IN (select EXISTING_GLDETAILNO from GL_BANK_DETAIL where EXISTING_GLDETAILNO is not null)) OR GLDETAIL.detailno={0})", AppCore.Utils.coalesce(Of Integer)(existing_gldetailno, 0)))
            Else
                qry.AddCustomWhere("(GLDETAIL.detailno NOT IN (select EXISTING_GLDETAILNO from GL_BANK_DETAIL where EXISTING_GLDETAILNO is not null)) ")
            End If
            qry.Run()

            GLDetailList = qry.List
        End Sub

        ''' <summary>
        ''' Picks an existing GL row whose signed amount exactly fills the transaction's remaining
        ''' gap, preferring the closest description. Assigning existing_gldetailno fires
        ''' PropertyChanged, which loads the audit number and amount.
        ''' </summary>
        Public Sub AutoFillExistingGLDetailno()

            'contains freshly added item?
            Dim baselinegap As Decimal
            ' When this line is already in Details its own amount is added back; e.g. total 1000,
            ' details 700 including this 200, gap 500.
            If Banktrans.Details.Contains(Me) Then
                baselinegap = Banktrans.amount - Banktrans.DetailAmountSum() + amount
            Else
                baselinegap = Banktrans.amount - Banktrans.DetailAmountSum()
            End If

            Dim scanlist As New List(Of Queries.gl_detail_lookup)
            For Each dt In GLDetailList
                If dt.debit - dt.credit = baselinegap Then 'perfects
                    scanlist.Add(dt)
                End If
            Next

            Dim mlist As List(Of Queries.gl_detail_lookup)
            ' Ranks exact-amount candidates by FuzzyStrings similarity of their description to
            ' this line's description, best first.
            mlist = scanlist.OrderByDescending(Function(row) row.description.MatchPercentage(description)).ToList() 'use fuzzy match
            If mlist.Count = 0 Then
                Exit Sub
            End If

            Dim match As Queries.gl_detail_lookup = mlist(0)
            existing_gldetailno = match.detailno
        End Sub
#End Region

#Region "handling of zero value match entries"
        ''' <summary>
        ''' used to load new entry GL details (bank match cancel use) in case of zero amount matches
        ''' This case happens when new entry (0) matches are fully reversed.. we dont know how many rows were created thus udnerlying
        ''' GL detail rows are not tagged. However the AUDIT TRAIL record holds detail of it all so what we do is...
        ''' [1] find the C_AUDIT_TRAIL record
        ''' [2] if found, return GL_DETAIL records using that value
        ''' [3] return empty list if none
        ''' </summary>
        ''' <param name="ddx"></param>
        Public Function GetNewEntryGLDetails(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Gldetail)
            ' Returns Nothing, not an empty list, when the line was never processed; callers must
            ' check for it.
            If Not match_auditno.HasValue Then Return Nothing

            Dim qry As New MelreDorQuery(Of Gldetail)(ddx)
            qry.AddWhere("auditno", match_auditno.Value)
            qry.Run()
            Return qry.List
        End Function
#End Region

        ''' <summary>
        ''' Images bind to the linked existing entry, or to the first GL row of this line's own
        ''' posting.
        ''' </summary>
        Private Function GetDocImgGLDetail() As Gldetail
            If existing_gldetailno.HasValue Then
                Return Existing_Gldetail
            ElseIf match_auditno.HasValue Then
                Dim gllist = GetNewEntryGLDetails(_ddx)
                If gllist.Count > 0 Then
                    Return gllist(0) 'img  will be bound to first entry
                End If
                Return Nothing
            Else
                Return Nothing
            End If
        End Function

        Public Function ImageCount() As Integer
            Return ImageCountTag()
        End Function

        Public Function ImageCountTag(Optional ByVal tag As String = Nothing) As Integer
            Return DDimageSupport.ImageCountTag(Me, tag)
        End Function

        Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
            ' Images must be loaded before being converted into document images.
            Images.Load()
            Return DDimageSupport.getDocImagesHelper(Of Gl_Image)(Images)
        End Function
        Public Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
            'save Images together with the master record
            DDimageSupport.saveDocImagesHelper(Of Gl_Image, Gl_Bank_Detail)(_ddx, dimgs, Images, Me)
        End Sub

        ''' <summary>
        ''' Builds the Gl_Image that ties a document image to this detail; the image helpers call
        ''' this when saving.
        ''' </summary>
        Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
            Dim gimg As New Gl_Image
            gimg.setDocimg(img)
            gimg.setBankdetail(Me)
            Return gimg
        End Function
    End Class


    Public Class propGl_Bank_Detail
        Inherits MelreDorDetailBindingList(Of Gl_Bank_Transaction, Gl_Bank_Detail)
        ''' <summary>
        ''' Detail list of a bank transaction, keyed on banktransno.
        ''' </summary>
        Public Sub New(ByVal stm As Gl_Bank_Transaction)
            MyBase.New("banktransno", stm)
        End Sub
    End Class

    Public Class gl_bank_detail_maintenance
        Inherits MaintenanceBase
        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Bank Match Maintenance"
            End Get
        End Property

        Public Overrides Sub Run(ddx As MelreDorContext)
            ' Removes orphan lines with no transaction; BeforeSave stops new ones being saved
            ' without one.
            ddx.runSQL("delete from GL_BANK_DETAIL where BANKTRANSNO is null")
        End Sub
    End Class
End Namespace
