Namespace GL
Public Class Gl_Budget
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_budget")
        With tbl
            .PrimaryKey("glbudgetno", ddTypes.aInteger)
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("year_", ddTypes.aInteger)
            .Column("month_", ddTypes.aInteger)
            .Column("target", ddTypes.aDecimal).Precision(12, 2)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
        End With
        Return tbl
    End Function
End Class
End Namespace
