' Moves every reference to one customer number onto another, across a fixed list of table and
' column pairs. The target number is fixed when the object is built. MergeFrom supplies the source
' number and runs one UPDATE per pair, all inside a single BeginSave/EndSave bracket on the
' context. Only referencing rows are rewritten; the source customer's own record is not deleted
' here.
Imports DDbase

Namespace Customer
Public Class CustomerMerge

    Private _main_customerno As Integer

    Public Sub New(ByVal main_customerno As Integer)
        _main_customerno = main_customerno
    End Sub

    Public Sub MergeFrom(ByVal ddx As MelreDorContext, mergefromcustomerno As Integer)
        ' One anonymous object supplies @from and @to to every statement. Table and column names
        ' are interpolated into the SQL text, so only the literal names passed below ever reach
        ' it.
        Dim json = New With {.[from] = mergefromcustomerno, .[to] = _main_customerno}
        Dim DoMerge As Action(Of String, String) = Sub(tblname, colname)
                                                       Dim sql As String = $"UPDATE {tblname} SET {colname}=@to WHERE {colname}=@from"
                                                       ddx.runSQL(sql, json)
                                                   End Sub
        ' Each update runs between this BeginSave and the EndSave at the end, so the whole set is
        ' issued as one save bracket.
        ddx.BeginSave()

        DoMerge("gldetail", "dbcrno")
        DoMerge("DBPAYMENT", "custno")
        DoMerge("dbdetail", "custno")
        DoMerge("DB_JOURNAL_DETAIL", "CUSTOMERNO")
        DoMerge("INV_TILL_TRANSACTION", "custno")
        DoMerge("INV_RECUR_INVOICE", "custno")
        DoMerge("INV_INVOICE", "custno")
        DoMerge("C_IMPORT", "DBMASTER_NO")
        DoMerge("QU_SALES_ORDER", "CUSTOMERNO")
        DoMerge("DBPAYMENT", "custno")
        DoMerge("DB_IMAGE", "custno")
        DoMerge("ST_RETURN_TO_SUPPLIER", "custno")
        DoMerge("DBDETAIL", "custno")
        DoMerge("DB_JOURNAL_DETAIL", "CUSTOMERNO")
        DoMerge("DBFORECASTOPPORTUNITIES", "custno")
        DoMerge("DBMASTER", "PAIDBYNO")
        DoMerge("JOBCARD", "custno")
        DoMerge("QUOTE", "custno")
        DoMerge("DBCONVERSATIONS", "custno")
        DoMerge("INV_CREDITNOTE", "custno")
        DoMerge("DB_SERVICEITEMS", "custno")
        DoMerge("GL_EFT_BATCH_DETAIL", "custno")
        DoMerge("DB_SERVICE_FEEDBACK", "CUSTOMERNO")
        DoMerge("DBCONTACTDETAIL", "custno")
        DoMerge("DB_LOYALTYCARD_DETAIL", "CUSTOMERNO")
        DoMerge("INV_CASHUP_BANKDEPOSIT_CHEQUE", "custno")
        DoMerge("C_PROJECTS", "custno")
        DoMerge("Dbdetaillinkedallocation", "custno")
        DoMerge("GL_BANK_DETAIL", "CUSTOMERNO")
        DoMerge("GL_BANK_MATCHRULE", "CUSTOMERNO")
        DoMerge("INV_3RDPARTY_FINANCE", "finance_customerno")
        DoMerge("st_order", "brisavex_customerno")

        ddx.EndSave()
    End Sub

End Class
End Namespace
