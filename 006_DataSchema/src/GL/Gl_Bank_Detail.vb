Namespace GL
Public Class Gl_Bank_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_bank_detail")
        With tbl
            .PrimaryKey("bankdetailno", ddTypes.aInteger)
            .Column("banktransno", ddTypes.aInteger).ForeignKey("gl_bank_transaction")
            .Column("existing_auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("existing_gldetailno", ddTypes.aInteger).ForeignKey("gldetail")
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("debit", ddTypes.aDecimal).Precision(12, 2)
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("match_auditno", ddTypes.aInteger).ForeignKey("c_audit_trail", ForeignKey_Delete_Action.SetNull, ForeignKey_Update_Action.Update)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
        End With
        Return tbl
    End Function
End Class
End Namespace
