Namespace GL
Public Class Gl_Summary_Month
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_summary_month")
        With tbl
            .PrimaryKey("glsummarymonth_no", ddTypes.aInteger)
            .Column("accountno", ddTypes.aInteger)
            .Column("debit", ddTypes.aDecimal).Precision(14, 2)
            .Column("credit", ddTypes.aDecimal).Precision(14, 2)
            .Column("gldate", ddTypes.aDate)
            .Column("gldate_min", ddTypes.aDate)
            .Column("gldate_max", ddTypes.aDate)
            .Column("year_", ddTypes.aInteger)
            .Column("month_", ddTypes.aInteger)
            .Column("last_modified", ddTypes.aDateTime)
            .Column("branchno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
