Namespace Customer
Public Class Dbdetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbdetail")
        With tbl
            .PrimaryKey("dbdetailno", ddTypes.aInteger)
            .Column("allocated", ddTypes.aString).Length(1)
            .Column("allocationnote", ddTypes.aString).Length(128)
            .Column("allocations", ddTypes.aDecimal).Precision(11, 2)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("bdreftype", ddTypes.aString).Length(3)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("clerkno", ddTypes.aInteger).ForeignKey("employees")
            .Column("credit", ddTypes.aDecimal).Precision(11, 2)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("dbdate", ddTypes.aDate)
            .Column("debit", ddTypes.aDecimal).Precision(11, 2)
            .Column("description", ddTypes.aString).Length(60)
            .Column("docrefno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("module", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(60)
            .Column("orderno", ddTypes.aString).Length(50)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("vatno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
        End With
        Return tbl
    End Function
End Class
End Namespace
