Namespace Customer
Public Class Db_Journal
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_journal")
        With tbl
            .PrimaryKey("journalno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("completed", ddTypes.aBoolean)
            .Column("description", ddTypes.aString).Length(50)
            .Column("editdate", ddTypes.aDateTime)
            .Column("edituser", ddTypes.aInteger).ForeignKey("employees")
            .Column("jtype", ddTypes.aString).Length(1)
            .Column("serverno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("currencyno", ddTypes.aInteger).ForeignKey("c_currency")
            .Column("currency_roe_default", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
