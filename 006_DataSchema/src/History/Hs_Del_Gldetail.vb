Namespace History
''' <summary>
''' Copy of each gldetail row deleted, stamped with c_modified by a trigger.
''' </summary>
Public Class Hs_Del_Gldetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("hs_del_gldetail")
        With tbl
            .PrimaryKey("detailno", ddTypes.aInteger)
            .Column("accountno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("createdate", ddTypes.aDateTime)
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("dbcrno", ddTypes.aInteger)
            .Column("debit", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("docrefno", ddTypes.aInteger)
            .Column("seqno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("exported", ddTypes.aInteger)
            .Column("gldate", ddTypes.aDate)
            .Column("module", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("reconciled", ddTypes.aBoolean)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("reversal_for_auditno", ddTypes.aInteger)
            .Column("reversed_by_auditno", ddTypes.aInteger)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger)
            .Column("vatrekonno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl.Trigger(HsDel.Trigger(tbl, "gldetail"))
    End Function
End Class
End Namespace
