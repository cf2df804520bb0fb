' Repairs customer ledger rows posted from invoices and then normalises their signs. The private
' fix finds invoice audit groups whose credits exceed their debits by exactly the invoice change,
' and it sets the credit rows to the debit total. Run calls the fix first. It then uses direct SQL
' to move negative amounts to the opposite column and to clear allocations on credit rows.
Namespace Customer
Public Class DbDetailMaintenance
    Inherits MaintenanceBase

    Private Sub _fixDbDetailCashOnAccountWithChange(ddx As MelreDorContext)
        Dim sqls As String = <sql><![CDATA[
select  count(*) as rc,sum(debit) as sd,sum(credit) as sc,DBDETAIL.auditno,max(inv_invoice.change) as change,
( sum(credit) - max(inv_invoice.change) ) as sss
from DBDETAIL
INNER JOIN INV_INVOICE ON INV_INVOICE.INVOICENO = DBDETAIL.DOCREFNO
where
module = 'INV'
group by
auditno 
having 
sum(debit) > 0 and sum(credit) > 0
and ( sum(credit) - max(inv_invoice.change) ) = sum(debit)
and sum(inv_invoice.change) > 0
 
                               ]]></sql>.Value
        ' Example: debits of 100 and a credit of 120 on an invoice with change 20 give 120 - 20 =
        ' 100, so the group qualifies and sd is 100.
        Dim lx As List(Of Dictionary(Of String, Object)) = ddx.getSQLvalues(sqls)
        Dim invRefs As New HashSet(Of String)
        For Each rx In ddx.getSQLvalues("select distinct DBDETAIL.DOCREFNO as docrefno from DBDETAIL INNER JOIN INV_INVOICE ON INV_INVOICE.INVOICENO = DBDETAIL.DOCREFNO where module = 'INV'")
            invRefs.Add(CStr(rx("docrefno")))
        Next
        For Each px In lx
            Dim ddq As New MelreDorQuery(Of Dbdetail)(ddx)
            ddq.AddWhere("auditno", px("auditno"))
            ddq.AddWhere("module", "INV")
            ddq.Run()
            For Each dbd In ddq.List
                If Not invRefs.Contains(CStr(dbd.docrefno)) Then Continue For
                If dbd.credit > 0 Then
                    dbd.credit = CDec(px("sd"))
                End If
                ' Each row of the group that references an invoice is saved, whether or not its
                ' credit was changed.
                ddx.BeginSave()
                ddx.Save(dbd)
                ddx.EndSave()
            Next

        Next
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        _fixDbDetailCashOnAccountWithChange(ddx)

        ddx.runSQL("UPDATE DBDETAIL SET credit = abs(debit),debit=0 WHERE module = 'INV' AND debit < 0")
        ddx.runSQL("UPDATE DBDETAIL SET debit = abs(credit),credit=0 WHERE module = 'INV' AND credit < 0")
        ' This applies to credit rows of every module, not only INV.
        ddx.runSQL("UPDATE DBDETAIL SET ALLOCATIONS = 0 WHERE credit > 0")

    End Sub
End Class
End Namespace
