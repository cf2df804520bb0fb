Namespace History
''' <summary>
''' Copy of each dbdetail row deleted, stamped with c_modified by a trigger.
''' </summary>
Public Class Hs_Del_Dbdetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("hs_del_dbdetail")
        With tbl
            .PrimaryKey("dbdetailno", ddTypes.aInteger)
            .Column("allocated", ddTypes.aString).Length(255)
            .Column("allocationnote", ddTypes.aString).Length(255)
            .Column("allocations", ddTypes.aDecimal).Precision(12, 2)
            .Column("auditno", ddTypes.aInteger)
            .Column("bdreftype", ddTypes.aString).Length(255)
            .Column("branchno", ddTypes.aInteger)
            .Column("clerkno", ddTypes.aInteger)
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("custno", ddTypes.aInteger)
            .Column("dbdate", ddTypes.aDate)
            .Column("debit", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("docrefno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("module", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("orderno", ddTypes.aString).Length(255)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
            .Column("vatno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl.Trigger(HsDel.Trigger(tbl, "dbdetail"))
    End Function
End Class
End Namespace
