Namespace GL
Public Class Gldetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gldetail")
        With tbl
            .PrimaryKey("detailno", ddTypes.aInteger)
            .Column("accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("createdate", ddTypes.aDateTime)
            .Column("credit", ddTypes.aDecimal).Precision(14, 2)
            .Column("dbcrno", ddTypes.aInteger)
            .Column("debit", ddTypes.aDecimal).Precision(14, 2)
            .Column("description", ddTypes.aString).Length(150)
            .Column("docrefno", ddTypes.aInteger)
            .Column("seqno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("exported", ddTypes.aInteger)
            .Column("gldate", ddTypes.aDate)
            .Column("module", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("reconciled", ddTypes.aBoolean)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("reversal_for_auditno", ddTypes.aInteger)
            .Column("reversed_by_auditno", ddTypes.aInteger)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("vatrekonno", ddTypes.aInteger).ForeignKey("gl_vatrekon")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
        End With
        Return tbl
    End Function
End Class
End Namespace
