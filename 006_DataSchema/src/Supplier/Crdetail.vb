Namespace Supplier
Public Class Crdetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("crdetail")
        With tbl
            .PrimaryKey("detailno", ddTypes.aInteger)
            .Column("allocationnote", ddTypes.aString).Length(60)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("bdreftype", ddTypes.aString).Length(3)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("clerkno", ddTypes.aInteger).ForeignKey("employees")
            .Column("credit", ddTypes.aDecimal).Precision(11, 2)
            .Column("creditorno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("crrekonno", ddTypes.aInteger).ForeignKey("crrecondescriptions")
            .Column("debit", ddTypes.aDecimal).Precision(11, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("docrefno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("module", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(60)
            .Column("orderno", ddTypes.aString).Length(30)
            .Column("purdate", ddTypes.aDate)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("suppinvno", ddTypes.aString).Length(35)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("allocation", ddTypes.aDecimal).Precision(12, 2)
            .Column("cr_recon_detailno", ddTypes.aInteger).ForeignKey("cr_recon_detail")
            .Column("cr_reconno", ddTypes.aInteger).ForeignKey("cr_recon")
            .Column("recon_complete", ddTypes.aBoolean)
            .Column("payment_credits", ddTypes.aDecimal).Precision(12, 2)
            .Column("payment_discount", ddTypes.aDecimal).Precision(12, 2)
            .Column("payment_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("payment_journalno", ddTypes.aInteger).ForeignKey("cr_journal")
        End With
        Return tbl
    End Function
End Class
End Namespace
