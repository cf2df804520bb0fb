Namespace Invoice
Public Class Inv_Cashup_Main
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_cashup_main")
        With tbl
            .PrimaryKey("cashupno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("total", ddTypes.aDecimal).Precision(12, 2)
            .Column("float_increase", ddTypes.aDecimal).Precision(12, 2)
            .Column("asof", ddTypes.aDateTime)
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("auditno_end", ddTypes.aInteger)
            .Column("edit_userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("edit_datetime", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
