' Extends the generated GL detail row with document-image links, validation, save-time stamping
' and shared ledger queries. Images are collected through AuditImages, a detail list keyed on
' gldetailno; getDocImages fills it from GL_IMAGE before passing it to the shared image helper,
' and NewImage and saveDocImages create and persist new links. Before each save,
' ModifiedBeforeSave validates the row and stamps editor fields unless only reconciliation fields
' changed. Shared functions check reconciliation state per audit number, find the ledger date
' range, build a reversing entry and map source document types to module codes.
Imports System.ComponentModel
Imports melredor.DD.GL

Imports melredor.Common

Namespace GL


Public Class Gldetail
    Inherits melredor.DD.GL.Gldetail
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport


    ''' <summary>
    ''' Child Gl_Image rows linked to this detail through the gldetailno column; getDocImages loads
    ''' into it and saveDocImages writes through it.
    ''' </summary>
    Public WithEvents AuditImages As MelreDorDetailBindingList(Of Gldetail, Gl_Image) = New MelreDorDetailBindingList(Of Gldetail, Gl_Image)("gldetailno", Me, Nothing)

    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        Dim q As New MelreDorQuery(Of Gl_Image)(_ddx)
        ' Collects image numbers linked to this detail or to any detail sharing its audit number,
        ' so an image attached to one line of a posting shows on all of its lines; GROUP BY
        ' removes duplicates.
        Dim s As String = String.Format("SELECT DOCIMGNO FROM GL_IMAGE WHERE gldetailno = {0} OR auditno = {1}", detailno, auditno)
        ' Adjustment-journal lines also pick up images tied to the journal itself, e.g. module AJ
        ' with docrefno 12 appends " OR ajno = 12".
        If (module_ = "AJ") Then
            s &= String.Format(" OR ajno = {0}", docrefno)
        End If
        s &= " GROUP BY DOCIMGNO"
        q.AddCustomWhere(String.Format("DOCIMGNO IN ({0})", s))
        q.Run()

        'Fix issue with details being linked to different header record (should be fast enough for gldetail table)
        Me.AuditImages.__LoadInto(q.List) ' This prevents a Select Statement from re-selecting any gldetails for each gl_image

        Return DDimageSupport.getDocImagesHelper(Of Gl_Image)(AuditImages)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Gl_Image, Gldetail)(_ddx, dimgs, Me.AuditImages, Me)
    End Sub
    ''' <summary>
    ''' Copies auditno onto the new link so the audit-number branch of getDocImages also finds the
    ''' image from sibling lines.
    ''' </summary>
    Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim dimg As New Gl_Image()
        dimg.setDocimg(img)
        dimg.setGldetail(Me)
        dimg.auditno = Me.auditno
        Return dimg
    End Function

    ''' <summary>
    ''' Checks account, date, non-negative debit and credit, then branch, stopping at the first
    ''' failure, so at most one column error is set; zero amounts pass.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If Not accountno.HasValue Then
            SetColumnError("accountno", "GLDETAIL:Account Required")
            Return False
        End If
        If Not gldate.HasValue Then
            SetColumnError("gldate", "GLDETAIL:Date Required")
            Return False
        End If
        If debit < 0 Then
            SetColumnError("debit", "GLDETAIL:debit can not be negative")
            Return False
        End If
        If credit < 0 Then
            SetColumnError("credit", "GLDETAIL:credit can not be negative")
            Return False
        End If
        If Not branchno.HasValue Then
            SetColumnError("branchno", "GLDETAIL:Branch Required")
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Runs before a modified row is saved; an invalid row aborts the save by throwing with the
    ''' error text IsValid left behind.
    ''' </summary>
    Private Sub Gldetail_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        If Not IsValid() Then
            Throw New InvalidBizException([Error])
        End If

        ' Compares current column values with the stored ones; when the only changes are
        ' reconciled, nota, or exactly those two, the editor stamp is skipped so reconciling does
        ' not count as an edit.
        Dim updated = _ddx._update_changed_fields(Me, _ddx.__GetColumnData(Me))
        If updated.Count = 1 AndAlso (updated.Keys(0) = "reconciled" Or _
        updated.Keys(0) = "nota") Then
            'Reconcilation done - DO NOT update editdate/usereditno
            Exit Sub
        End If

        If updated.Count = 2 AndAlso updated.Keys.Contains("reconciled") And updated.Keys.Contains("nota") Then
            'Reconcilation done - DO NOT update editdate/usereditno
            Exit Sub
        End If


        ' Only empty stamps are filled, so an editdate or usereditno already set is kept on later
        ' edits.
        If Not Me.editdate.HasValue Then
            Me.editdate = DateTime.Now
        End If

        If Not Me.usereditno.HasValue Then
            Me.usereditno = Me._ddx.ActiveUserNo
        End If

    End Sub


    Public Sub New()
        Me.createdate = Date.Today
    End Sub

    ''' <summary>
    ''' Looks only at lines on reconcilable accounts and returns True when the highest RECONCILED
    ''' value is 1, e.g. lines with 0 and 1 give True; with no such lines the max is NULL and the
    ''' result is False.
    ''' </summary>
    Public Shared Function IsAuditNoReconciled(ddx As MelreDorContext, auditno As Integer) As Boolean
        Dim sql = <sql>
SELECT
  max(GLDETAIL.RECONCILED)
FROM
  GLDETAIL
  INNER JOIN GLACCOUNT ON GLDETAIL.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
WHERE
  GLACCOUNT.RECONCILABLE = 1
AND
  gldetail.auditno = @auditno
                      </sql>.Value


        Dim res = ddx.getSQLvalue(sql, New With {auditno})
        If res Is Nothing Then Return False
        If res = 1 Then Return True


        Return False
    End Function

    ''' <summary>
    ''' Any non-null VATREKONNO on a line of the audit counts as VAT reconciled; the number's value
    ''' is not examined.
    ''' </summary>
    Public Shared Function IsAuditNoVatReconciled(ddx As MelreDorContext, auditno As Integer) As Boolean
        Dim sql = <sql>
SELECT
  max(GLDETAIL.VATREKONNO)
FROM
  GLDETAIL  
WHERE
  gldetail.auditno = @auditno
                      </sql>.Value


        Dim res = ddx.getSQLvalue(sql, New With {auditno})
        If res Is Nothing Then Return False

        'reconciled
        Return True
    End Function


    ''' <summary>
    ''' Earliest ledger date, or today when the lookup yields Nothing, as for an empty table;
    ''' LastGLDate mirrors this with the latest date.
    ''' </summary>
    Public Shared Function FirstGLDate(ddx As MelreDorContext) As Date
        Dim v = ddx.getSQLvalueDate("select min(gldate) from gldetail")
        If v Is Nothing Then Return Date.Today
        Return CDate(v)
    End Function
    Public Shared Function LastGLDate(ddx As MelreDorContext) As Date
        Dim v = ddx.getSQLvalueDate("select max(gldate) from gldetail")
        If v Is Nothing Then Return Date.Today
        Return CDate(v)
    End Function


    ''' <summary>
    ''' Returns an unsaved mirror line with debit and credit swapped, e.g. debit 100, credit 0
    ''' becomes debit 0, credit 100; accountno is not copied, so the caller must set it before
    ''' IsValid will pass.
    ''' </summary>
    Public Shared Function BalancingEntry(other As Gldetail) As Gldetail
        Dim g As New Gldetail
        g.auditno = other.auditno
        g.branchno = other.branchno
        g.projectno = other.projectno
        g.debit = other.credit
        g.credit = other.debit
        g.description = other.description
        g.docrefno = other.docrefno
        g.gldate = other.gldate
        g.module_ = other.module_
        g.usereditno = other.usereditno
        g.dbcrno = other.dbcrno

        Return g
    End Function


    ''' <summary>
    ''' Matches the exact runtime type, so a subclass falls through to the exception; supplier
    ''' journals yield two module codes, SPAY and SJ, and both adjustment-journal types yield AJ.
    ''' </summary>
    Public Shared Function ModulesFor(ob As DDbase) As List(Of String)
        If ob Is Nothing Then Throw New Exception("ModulesFor Source Doc Nothing")

        Dim r As New List(Of String)
        Dim t = ob.GetType()

        If t = GetType(Customer.Db_Journal) Then
            r.Add("CJ")

        ElseIf t = GetType(Stock.St_Goods_Receiving) Then
            r.Add("GRV")

        ElseIf t = GetType(Stock.St_Return_To_Supplier) Then
            r.Add("RTS")

        ElseIf t = GetType(Jobcard_.Jobcard) Then
            r.Add("JOB")

        ElseIf t = GetType(GL.Gl_Adjustmentjournal) Then
            r.Add("AJ")

        ElseIf t = GetType(GL.Gl_Adjustmentjournal_Detail) Then
            r.Add("AJ")

        ElseIf t = GetType(Supplier.Cr_Journal) Then
            r.Add("SPAY")
            r.Add("SJ")

        Else
            Throw New Exception(String.Format("Module lookup failed for '{0}'", ob.GetType.Name))
        End If


        Return r
    End Function

End Class
End Namespace
