' Keeps adjustment journals: a master with detail lines grouped by sequence number, and attached
' document images. Lines are entered through addLine and the detail property handlers, which keep
' one side of each line nonzero and recompute VAT. isValid checks that every sequence shares one
' date and branch and nets to zero. Process then posts GL lines and stamps audit numbers in one
' save, and Reverse deletes them by audit number. Init must run before most other members, because
' validation, the save hook and new lines read the context it stores.
Imports System.ComponentModel
Imports melredor.Common
Imports AppCore


Namespace GL
''' <summary>
''' Journal master with its detail lines and images; the context stored by Init is used by isValid,
''' addLine and the save and delete handlers.
''' </summary>
Public Class Gl_Adjustmentjournal
    Inherits DD.GL.Gl_Adjustmentjournal
    Implements IHasDocImage, IHasDocImageHelperSupport

    Public WithEvents Detail As MelreDorDetailBindingList(Of Gl_Adjustmentjournal, Gl_Adjustmentjournal_Detail)
    Public WithEvents Images As MelreDorDetailBindingList(Of Gl_Adjustmentjournal, Gl_Image)

    Public Sub New()
        Detail = New MelreDorDetailBindingList(Of Gl_Adjustmentjournal, Gl_Adjustmentjournal_Detail)("ajbatchno", Me, Nothing)
        Images = New MelreDorDetailBindingList(Of Gl_Adjustmentjournal, Gl_Image)("ajno", Me, Nothing)
        ' A new journal defaults to a timestamped description so it can be told apart before the
        ' user names it.
        Me.description = "Batch " & Date.Now.ToString("dd/MM/yyyy HH:mm")
    End Sub

    ''' <summary>
    ''' Stores the context and fills branch and editing user from it; must be called before addLine
    ''' or isValid, which both read _ddx.
    ''' </summary>
    Public Overloads Sub Init(ByVal ddx As MelreDorContext)
        Me._ddx = ddx
        Me.branchno = ddx.DefaultBranchNo
        Me.edituserno = ddx.ActiveUserNo
        Me.Detail.NewMaster()
        Me.Images.NewMaster()
    End Sub
    ''' <summary>
    ''' Net of debit minus credit over every line of the journal, not per sequence; zero means all
    ''' entered lines so far cancel out.
    ''' </summary>
    Public Function Balance() As Decimal
        Balance = 0
        For Each d As Gl_Adjustmentjournal_Detail In Detail
            Balance = Balance + (d.debit - d.credit)
        Next
    End Function
    ''' <summary>
    ''' Highest seq among the lines, or 0 when there are none.
    ''' </summary>
    Public Function MaxSeqNumber() As Integer
        Dim m As Decimal = 0
        For Each d As Gl_Adjustmentjournal_Detail In Detail
            m = Math.Max(m, d.seq)
        Next
        Return m
    End Function
    ''' <summary>
    ''' A new line joins the current sequence while the journal is out of balance and starts the
    ''' next one once it balances. With no lines, max is 0 and balance 0, so the first line gets seq
    ''' 1. After debit 100 on seq 1 the balance is 100, so the next line stays on seq 1; after the
    ''' matching credit 100 the balance is 0, so the following line gets seq 2.
    ''' </summary>
    Public Function addLine() As Gl_Adjustmentjournal_Detail
        Dim n As Gl_Adjustmentjournal_Detail
        n = New Gl_Adjustmentjournal_Detail()
        n.setAjbatch(Me)
        n.Init(_ddx)
        n.seq = MaxSeqNumber()
        If Me.Balance = 0 Then
            n.seq += 1
        End If
        Detail.Add(n)
        Return n
    End Function
    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function

    ''' <summary>
    ''' Counts images whose tag equals the given tag under VB string comparison; every call reloads
    ''' the images through getDocImages.
    ''' </summary>
    Public Function ImageCountTag(tag As String) As Integer
        Dim dimgsall As New BindingList(Of Common.C_Document_Image)
        Dim dimgs As New BindingList(Of Common.C_Document_Image)
        dimgsall = getDocImages()
        For Each d As C_Document_Image In dimgsall
            If d.tag = tag Then
                dimgs.Add(d)
            End If
        Next
        Return dimgs.Count
    End Function

    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        'dirty hack to allow existing records's images to be shown.
        Me.Images.Load(Nothing, False)
        Return DDimageSupport.getDocImagesHelper(Of Gl_Image)(Me.Images)
    End Function


    ''' <summary>
    ''' Saving is delegated to the shared image helper, which receives this journal as owner and its
    ''' Images list.
    ''' </summary>
    Public Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Gl_Image, Gl_Adjustmentjournal)(Me._ddx, dimgs, Images, Me)
    End Sub
    ''' <summary>
    ''' Builds an image record linked to both the document image and this journal.
    ''' </summary>
    Public Function NewImage(ByVal img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim daimg As New Gl_Image()
        daimg.setDocimg(img)
        daimg.setAj(Me)
        Return daimg
    End Function
    ''' <summary>
    ''' Set edituserno and editdate automatically
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Gl_Adjustmentjournal_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        ' Stamps the edit date and user on every modified save; relies on _ddx having been set by
        ' Init.
        Me.editdate = Date.Today
        Me.edituserno = _ddx.ActiveUserNo
    End Sub

    ''' <summary>
    ''' Returns True without checks for a completed journal. Otherwise it reports the first problem
    ''' found in _error, plus the detail index for line errors. The order is branch, then each
    ''' line's own checks, then date and branch agreement within a sequence, then zero net per
    ''' sequence.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        If Me.completed Then Return True
        'Here we have to check for 0 over sequence Line.
        Dim dic As Dictionary(Of Integer, DateTime)
        Dim dic2 As Dictionary(Of Integer, Integer)
        Dim dbdv As Decimal = 0
        Dim dcdv As Decimal = 0
        Dim Iterator_Prev As Integer = -1
        dic = New Dictionary(Of Integer, DateTime)
        dic2 = New Dictionary(Of Integer, Integer)
        ' dicc holds the rounded net per sequence, e.g. seq 1 with debit 100.004 and credit 100
        ' rounds to 100.00 minus 100.00 = 0, so it passes.
        Dim dicc As New Dictionary(Of Integer, Decimal)
        For Each v As Gl_Adjustmentjournal_Detail In Detail
            Dim seq_id As Integer = v.seq
            If dicc.ContainsKey(seq_id) = True Then
                dicc(seq_id) += Math.Round(v.debit - v.credit, 2)
            Else
                dicc(seq_id) = Math.Round(v.debit - v.credit, 2)
            End If
        Next
        If Me.branchno Is Nothing Then
            SetColumnError("branchno", "Branch Required")
            Return False
        End If
        ' dic and dic2 remember the date and branch of the first line seen in each sequence; later
        ' lines in that sequence are compared against them.
        For Each v As Gl_Adjustmentjournal_Detail In Detail
            ' A failing line stops validation at once; its error and position are copied so the
            ' caller can point at the row.
            If Not v.isValid Then
                _error = v.Error
                _errdetailidx = Detail.IndexOf(v)
                Return False
            End If
            Dim gldate As Date
            Dim b_branchno As Integer
            'Ensure Every line with same sequence has same gldate.
            Dim seq_id As Integer
            seq_id = v.seq
            If dic.ContainsKey(seq_id) Then
                gldate = dic(seq_id)
                If v.gldate Is Nothing Then
                    v.SetColumnError("gldate", "Date Empty")
                Else
                    If v.gldate.Value.Date <> gldate.Date Then
                        ' The date rule can be switched off through this configuration key; it is
                        ' enforced when the key is absent.
                        If _ddx.Config.getConfigBool("gl.adjustmentjournal.checkdatesinsequence", True) = True Then
                            v.SetColumnError("gldate", "Dates cannot differ within sequence")
                        End If
                    End If
                End If
            Else
                ' Only reached after v.isValid passed, which rejects an empty date, so a date is
                ' recorded here.
                dic(seq_id) = v.gldate
            End If
            If dic2.ContainsKey(seq_id) Then
                b_branchno = dic2(seq_id)
                ' A line with no branch of its own is not compared; the first line in a sequence
                ' records the journal's branch when its own is empty.
                If Not v.branchno Is Nothing AndAlso Not v.branchno = b_branchno Then
                    v.SetColumnError("branchno", "Branch cannot differ within sequence")
                End If
            Else
                dic2(seq_id) = AppCore.Utils.coalesce(v.branchno, Me.branchno)
            End If
            ' Column errors set above fill v.Error, which turns them into a failed validation
            ' here.
            If Not String.IsNullOrEmpty(v.Error) Then
                _error = v.Error
                _errdetailidx = Detail.IndexOf(v)
                Return False
            End If
        Next
        'Using Dictionary for comparison Zero Line Total.
        For Each kv As Integer In dicc.Keys
            ' Checked only after every line passed, so an unbalanced sequence is reported last and
            ' names the sequence number.
            If dicc(kv) <> 0 Then
                _error = "Debits and credits do not match in sequence " & kv
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Posts the journal in one save: one audit number per sequence, and for each line a GL line
    ''' to its account net of VAT, carrying the line's VAT type and VAT amount (positive on a credit,
    ''' negative on a debit). A line with VAT of a VAT type with a rate also gets a VAT line on the
    ''' same side to that type's VAT account. For example, debit 115 with VAT 15 posts debit 100 to
    ''' the account and debit 15 to VAT input. Each line keeps its audit number (Reverse deletes by
    ''' it) and the journal is marked completed. On failure nothing stays posted.
    ''' </summary>
    Public Sub Process(ByVal ddx As MelreDorContext)
        ' Posting is refused for an already completed journal and for one failing isValid, before
        ' any save starts.
        If Me.completed Then Throw New InvalidBizException("Can't post a completed batch")
        If Not isValid() Then Throw New InvalidBizException(_error)
        BValidation.HasBeenProcessedCheck(ddx, Me)

        Try
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(Me)
            ' The first line of each sequence requests an audit number; later lines of that
            ' sequence reuse it, so all GL lines of one sequence share it.
            Dim audits As New Dictionary(Of Integer, Integer)
            For Each l As Gl_Adjustmentjournal_Detail In Detail
                If Not audits.ContainsKey(l.seq) Then audits(l.seq) = CInt(ddx.getAuditNo("AJ", ajno))
                Dim an As Integer = audits(l.seq)
                l.debit = AppCore.Utils.SmartRound(l.debit, 2)
                l.credit = AppCore.Utils.SmartRound(l.credit, 2)
                l.vatamount = AppCore.Utils.SmartRound(l.vatamount, 2)
                ' Amounts are rounded before the side is chosen; a line counts as a debit only
                ' when debit exceeds credit, otherwise it posts as a credit.
                Dim isdebit As Boolean = l.debit > l.credit

                l.loadVattype(False, False)
                Dim vat As Decimal = 0
                ' VAT is split out only for a positive VAT amount on a type with a positive rate;
                ' otherwise the whole amount goes to the line's account and vat stays 0.
                If l.Vattype.rate_per > 0 AndAlso l.vatamount > 0 Then vat = l.vatamount

                Dim g As New Gldetail
                g.auditno = an
                g.branchno = AppCore.Utils.coalesce(l.branchno, Me.branchno)
                g.projectno = Me.projectno
                g.debit = If(isdebit, l.debit - vat, 0D)
                g.credit = If(isdebit, 0D, l.credit - vat)
                g.description = l.description
                g.reference = l.reference
                g.docrefno = Me.ajno
                g.gldate = l.gldate
                g.createdate = DateTime.Now
                g.nota = l.note
                g.module_ = "AJ"
                g.accountno = l.glaccno
                g.vatno = l.vattypeno
                g.vatamount = If(isdebit, -vat, vat)
                g.usereditno = ddx.ActiveUserNo
                ddx.Save(g)

                If vat <> 0 Then
                    Dim v As New Gldetail
                    v.auditno = an
                    v.branchno = g.branchno
                    v.projectno = Me.projectno
                    v.debit = If(isdebit, vat, 0D)
                    v.credit = If(isdebit, 0D, vat)
                    v.description = "VAT:" & l.description
                    v.reference = l.reference
                    v.docrefno = Me.ajno
                    v.gldate = l.gldate
                    v.createdate = DateTime.Now
                    v.nota = l.note
                    v.module_ = "AJ"
                    v.accountno = l.Vattype(ddx)
                    v.usereditno = ddx.ActiveUserNo
                    ddx.Save(v)
                End If

                ' The audit number is kept on the line and persisted by Detail.Save below; Reverse
                ' deletes GL lines by it.
                l.auditno = an
            Next
            Me.completed = True
            ddx.Save(Me)
            Detail.Save(ddx)
            ddx.EndSave(False)
        Catch ex As Exception
            ddx.RollbackTransaction()
            Me.completed = False
            For Each l As Gl_Adjustmentjournal_Detail In Detail
                l.auditno = Nothing
            Next
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Empty rows are gathered first and deleted afterwards, so the Detail list is not changed
    ''' while it is being enumerated.
    ''' </summary>
    Public Sub removeEmptyRows(ByVal ddx As MelreDorContext)
        Dim al As New ArrayList
        For Each d As Gl_Adjustmentjournal_Detail In Me.Detail
            If d.isEmpty Then al.Add(d)
        Next
        For Each dd As Gl_Adjustmentjournal_Detail In al
            Me.Detail.DeleteItem(ddx, dd)
        Next
    End Sub

    Public Function isEmpty() As Boolean
        If Me.Detail.Count = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only a completed journal can be reversed, and not once any of its audit numbers is
    ''' VAT-reconciled or bank-reconciled. Each line's GL rows are deleted by audit number and the
    ''' cleared numbers saved in one save. Clearing completed and saving the master follow after
    ''' EndSave, as a separate save.
    ''' </summary>
    Public Sub Reverse(ByVal ddx As MelreDorContext)
        If Me.completed = True Then
            Dim hasreconciled As Boolean = False
            Dim issars As Boolean = False
            Me.Detail.Load(ddx, False)
            For Each d As Gl_Adjustmentjournal_Detail In Me.Detail
                If GL.Gldetail.IsAuditNoReconciled(ddx, d.auditno) Then hasreconciled = True
                If GL.Gldetail.IsAuditNoVatReconciled(ddx, d.auditno) Then issars = True
            Next
            If issars Then
                Throw New InvalidBizException("Vat Report done for this auditno - can't reverse")
            End If
            If hasreconciled Then
                Throw New InvalidBizException("Bank reconciliation done for this auditno - can't reverse")
            End If
            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each d As Gl_Adjustmentjournal_Detail In Me.Detail
                ddx.runSQL("DELETE FROM gldetail WHERE auditno = " & d.auditno)
                d.auditno = Nothing
            Next
            Me.Detail.Save(ddx)
            ddx.EndSave(False)
            Me.completed = False
            ddx.Save(Me)
        Else
            Throw New InvalidBizException("No need to reverse not posted")
        End If
    End Sub


    ''' <summary>
    ''' Writes one row per line with seq, date, description, amounts, account path, note, reference
    ''' and tax fields.
    ''' </summary>
    Public Sub ExportToXLSX(fn As String)
        Dim rs As New List(Of Dictionary(Of String, Object))
        For Each ajd As Gl_Adjustmentjournal_Detail In Me.Detail
            Dim d As Dictionary(Of String, Object)
            ' Empty lines and lines lacking an account or VAT type are skipped, since the account
            ' path and VAT code below are read from those records.
            If ajd.isEmpty Then Continue For
            If Not ajd.glaccno.HasValue Then Continue For
            If Not ajd.vattypeno.HasValue Then Continue For
            d = New Dictionary(Of String, Object)
            d("seq") = ajd.seq
            d("date") = ajd.gldate
            d("description") = ajd.description
            d("debit") = ajd.debit
            d("credit") = ajd.credit
            d("account") = ajd.Glacc.c_path
            d("note") = ajd.note
            d("reference") = ajd.reference
            d("tax_amount") = ajd.vatamount
            d("tax_code") = ajd.Vattype.vatkode
            rs.Add(d)
        Next
        AppCore.XLSWriter.WriteRSToXLS(fn, rs, Nothing)
    End Sub

    ''' <summary>
    ''' Deletion is checked against processing for the master, and for each line only when the lines
    ''' are already loaded.
    ''' </summary>
    Private Sub Gl_Adjustmentjournal_BeforeDelete() Handles MyBase.BeforeDelete
        BValidation.HasBeenProcessedCheck(_ddx, Me)
        If Me.Detail.IsLoaded Then
            For Each d In Me.Detail
                BValidation.HasBeenProcessedCheckAuditPerDetail(_ddx, d)
            Next
        End If
    End Sub


End Class

''' <summary>
''' Journal line: keeps amounts non-negative with only one side set, derives VAT from the
''' VAT-inclusive amount, and validates itself for the master's isValid.
''' </summary>
Public Class Gl_Adjustmentjournal_Detail
    Inherits DD.GL.Gl_Adjustmentjournal_Detail
    Implements IDetailObject(Of Gl_Adjustmentjournal)


    ''' <summary>
    ''' Empty if All in Null and Credit and Debit is 0.00
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isEmpty() As Boolean
        ' A line with an account, or with any amount, is not empty, even if all other fields are
        ' blank.
        If Me.glaccno Is Nothing And
            Me.credit = 0 And
            Me.debit = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Stores the context needed by isValid and defaults the line date to today.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        Me._ddx = ddx
        Me.gldate = Date.Today
    End Sub

    ''' <summary>
    ''' Collects several column errors in one pass, but returns at once on an empty date, because
    ''' the range checks that follow need a date.
    ''' </summary>
    Public Function isValid() As Boolean
        Dim retval As Boolean = True
        ClearErrors()
        If Me.Ajbatch.completed Then Return True 'Ignore check on newly completed rows so that reversal code will plod on.
        If Me.glaccno Is Nothing Then
            Me.SetColumnError("Glacc", "Account not set")
            retval = False
        End If
        If Me.glaccno IsNot Nothing Then
            Me.loadGlacc(False, False)
            If Not Me.Glacc.allowpost Then
                Me.SetColumnError("Glacc", "GL Account Not Allow Post")
                retval = False
            End If
        End If
        If Me.vattypeno Is Nothing Then
            Me.SetColumnError("Vattype", "Vat Type Not Set")
            retval = False
        End If
        If Me.gldate Is Nothing Then
            Me.SetColumnError("gldate", "Empty Date")
            Return False
        End If
        ' The date must lie within the configured posting window: a date equal to either bound
        ' passes.
        Dim __last As Date = _ddx.Config.GL_NotPost_Before
        Dim __end As Date = _ddx.Config.GL_NotPost_After
        If Me.gldate > __end Then
            SetColumnError("gldate", "Date after Not Post After setting: " & __end.ToShortDateString)
            retval = False
        End If
        If Me.gldate < __last Then
            SetColumnError("gldate", "Date before Not Post Before setting: " & __last.ToShortDateString)
            retval = False
        End If
        ' A line with both amounts zero is rejected, which also keeps Process from posting an
        ' empty GL line.
        If Me.debit = 0 And Me.credit = 0 Then
            SetColumnError("debit", "Debit and Credit both zero(0)")
            SetColumnError("credit", "Debit and Credit both zero(0)")
            retval = False
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Convert credit and debit to ABS 
    ''' </summary>
    ''' <param name="propName"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        ' Stores the absolute value, so entering -50 in credit stores 50 as credit; the side, not
        ' the sign, carries direction.
        If propName = "credit" Or propName = "debit" Then value = Math.Abs(value)
        Return value
    End Function

    ''' <summary>
    ''' Lines of a completed journal cannot be deleted; a line not yet attached to a journal can
    ''' always be deleted.
    ''' </summary>
    Private Sub Gl_Adjustmentjournal_Detail_BeforeDelete() Handles Me.BeforeDelete
        If Me.ajbatchno.HasValue Then
            Me.loadAjbatch(False, False)
            If Me.Ajbatch.completed Then
                Throw New InvalidBizException("Can't delete line on completed Adjustment Journal")
            End If
        End If
    End Sub
    Private Sub Gl_Adjustmentjournal_Detail_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "glaccno" Then
            If Me.glaccno IsNot Nothing Then
                Me.loadGlacc(False, False)
                ' Picking an account replaces the VAT type with the account's default; that change
                ' then triggers Calc through the vattypeno branch below.
                Me.vattypeno = Me.Glacc.vatdefaultno
            End If
        End If
        If e.PropertyName = "vattypeno" Then Me.Calc()
        ' when changing either debit or credit from 0 to different we set the other to 0 so not unusual code.
        If e.PropertyName = "credit" AndAlso credit > 0 Then
            debit = 0
            Me.Calc()
        End If
        If e.PropertyName = "debit" AndAlso debit > 0 Then
            credit = 0
            Me.Calc()
        End If
        ' The reference is generated from the date when it is empty or starts with "s", and
        ' follows later date changes; a reference not starting with "s" is kept.
        If e.PropertyName = "gldate" Then
            If Not gldate Is Nothing Then
                If String.IsNullOrEmpty(reference) Then
                    reference = "s" & AppCore.Utils.date2string(gldate)
                Else
                    If reference.StartsWith("s") Then
                        reference = "s" & AppCore.Utils.date2string(gldate)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With overwrite False nothing changes. Otherwise VAT is derived from credit + debit, which is
    ''' the line amount because one side is zero. A negative result is ignored, leaving the previous
    ''' vatamount.
    ''' </summary>
    Public Sub Calc(Optional overwrite As Boolean = True)
        If overwrite = False Then Return
        If Me.vattypeno IsNot Nothing Then
            Me.loadVattype(False, False)
            Dim vatamt As Decimal
            vatamt = Me.Vattype.amountFromInclusive(Me.credit + Me.debit)
            If vatamt >= 0 Then
                Me.vatamount = vatamt
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links the line to its journal; called by the detail list when lines are attached to a
    ''' master.
    ''' </summary>
    Public Sub setParent(ByVal ob As Gl_Adjustmentjournal) Implements IDetailObject(Of Gl_Adjustmentjournal).setParent
        Me.setAjbatch(ob)
    End Sub

End Class

''' <summary>
''' Fixed codes for bank transaction matching, and a value and description list built from them for
''' selection controls.
''' </summary>
Public Class BankTransactionMatchingMethod
    Public Shared ReadOnly Property FITID As String
        Get
            Return "FITID"
        End Get
    End Property
    Public Shared ReadOnly Property FUZZY As String
        Get
            Return "FUZZY"
        End Get
    End Property
    Public Shared ReadOnly Property HASH As String
        Get
            Return "HASH"
        End Get
    End Property
    ''' <summary>
    ''' Returns a new list on each call, so callers may modify it freely.
    ''' </summary>
    Public Shared Function Methods() As BindingList(Of Misc.GenericValueDescriptionClass)
        Dim rtn As New BindingList(Of Misc.GenericValueDescriptionClass)
        rtn.Add(New Misc.GenericValueDescriptionClass(BankTransactionMatchingMethod.FITID, "FITID"))
        rtn.Add(New Misc.GenericValueDescriptionClass(BankTransactionMatchingMethod.FUZZY, "Fuzzy"))
        rtn.Add(New Misc.GenericValueDescriptionClass(BankTransactionMatchingMethod.HASH, "HASH"))
        Return rtn
    End Function


End Class


End Namespace
