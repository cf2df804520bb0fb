Namespace Common
Public Class C_Audit_Trail
    Inherits melredor.DD.Common.C_Audit_Trail


    ''' <summary>
    ''' Reason is empty whenever CanDelete is True.
    ''' </summary>
    Public Class CanDeleteResult
        Public Property CanDelete As Boolean
        Public Property Reason As String

        Public Sub New(fCanDelete As Boolean, fReason As String)
            CanDelete = fCanDelete
            Reason = fReason
        End Sub
    End Class

    ''' <summary>
    ''' Same as CanDelete except that it skips the bank reconciliation check. Only a VAT-reconciled
    ''' audit number is refused.
    ''' </summary>
    Public Shared Function CanDeleteBMan(ddx As MelreDorContext, auditno As Integer?) As CanDeleteResult
        If Not auditno.HasValue Then Return New CanDeleteResult(False, "No AuditNo Provided")
        If GL.Gldetail.IsAuditNoVatReconciled(ddx, auditno) Then Return New CanDeleteResult(False, "Vat Report done for this auditno - can't change/delete")
        Return New CanDeleteResult(True, "")
    End Function


    ''' <summary>
    ''' Checks run in order: missing number, VAT reconciled, bank reconciled. The first one that
    ''' fails supplies the reason.
    ''' </summary>
    Public Shared Function CanDelete(ddx As MelreDorContext, auditno As Integer?) As CanDeleteResult
        If Not auditno.HasValue Then Return New CanDeleteResult(False, "No AuditNo Provided")
        If GL.Gldetail.IsAuditNoVatReconciled(ddx, auditno) Then Return New CanDeleteResult(False, "Vat Report done for this auditno - can't change/delete")
        If GL.Gldetail.IsAuditNoReconciled(ddx, auditno) Then Return New CanDeleteResult(False, "Bank reconciliation completed")
        Return New CanDeleteResult(True, "")
    End Function


    Private _deletedAffectedCustnos As List(Of Integer)

    Private Sub C_Audit_Trail_BeforeDelete() Handles Me.BeforeDelete
        ' Status is written before the row goes, recording who deleted it and when.
        status = String.Format("Deleted by {0} at {1}", _ddx.ActiveUser.empcode, DateTime.Now)

        Dim du = _ddx.getSQLvalue(<sql>select INVOICENO from INV_INVOICE WHERE AUDITNO = @auditno</sql>.Value, New With {.auditno = auditno})
        'mark as trashed any delivery notes etc
        Dim invn = If(du Is Nothing, CType(Nothing, Integer?), CType(du, Integer?))

        ' Runs only when an invoice carries this audit number. Quotes are reopened only if they
        ' have no job and no sales order. Serial numbers lose their job card link.
        If invn IsNot Nothing Then
            With _ddx
                'set as incomplete so that they can be worked on again, even if though this job is deleted.. else it will not be dispalyed if it is included in reports etc.. and be found in searches.. so people think its work is missing
                .runSQL("UPDATE JOBCARD SET completed = 0 WHERE invoiceno = @invoiceno", New With {.invoiceno = invn})
                .runSQL("UPDATE QUOTE SET completed = 0 WHERE jobno is null AND quoteno not in (select quoteno from QU_SALES_ORDER where quoteno is not null) AND invoiceno = @invoiceno", New With {.invoiceno = invn})
                .runSQL("UPDATE St_Serial_Number SET jobcardno = null WHERE invoiceno = @invoiceno", New With {.invoiceno = invn})
            End With
        End If

        'get old custno
        Dim dd = _ddx.getSQLvalue(<sql>select custno from INV_INVOICE WHERE AUDITNO = @auditno</sql>.Value, New With {.auditno = auditno})
        Dim oldcustno = If(dd Is Nothing, CType(Nothing, Integer?), CType(dd, Integer?))

        ' The customer has to be read now, because the invoice row is gone by AfterDelete. The
        ' list is rebuilt on every delete.
        _deletedAffectedCustnos = New List(Of Integer)
        If oldcustno IsNot Nothing Then
            _deletedAffectedCustnos.Add(oldcustno)
        End If

        ' Every GL line of this audit number is stamped with the deleting user and the time.
        _ddx.runSQL("UPDATE GLDETAIL SET USEREDIT=@empno,EDITDATE=@datum WHERE auditno=@auditno", New With {.empno = _ddx.ActiveUser.empno, .datum = DateTime.Now, .auditno = auditno})
    End Sub

    ''' <summary>
    ''' Relies on BeforeDelete having filled _deletedAffectedCustnos on this same instance. Each
    ''' affected customer is saved separately.
    ''' </summary>
    Private Sub C_Audit_Trail_AfterDelete() Handles Me.AfterDelete
        'customer loyalty points storage update needed after delete of strasaction.. after transaction goes from datatable!
        For Each oldcustno In _deletedAffectedCustnos
            Dim dbmaster = _ddx.Load(Of melredor.Customer.Dbmaster)(oldcustno)
            dbmaster.UpdateLoyaltyPoints(_ddx)
            _ddx.Save(dbmaster)
        Next
    End Sub



End Class
End Namespace
