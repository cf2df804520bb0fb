Namespace Stock
Public Class St_Adjustment
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_adjustment")
        With tbl
            .PrimaryKey("stadjno", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("description", ddTypes.aString).Length(255)
            .Column("edit_user", ddTypes.aInteger).ForeignKey("employees")
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("total", ddTypes.aDecimal).Precision(12, 2)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
        End With
        Return tbl
    End Function
End Class
End Namespace
