Namespace GL
Public Class Gl_Summary_Day
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_summary_day")
        With tbl
            .PrimaryKey("glsummaryday_no", ddTypes.aInteger)
            .Column("accountno", ddTypes.aInteger)
            .Column("debit", ddTypes.aDecimal).Precision(14, 2)
            .Column("credit", ddTypes.aDecimal).Precision(14, 2)
            .Column("gldate", ddTypes.aDate)
            .Column("year_", ddTypes.aInteger)
            .Column("month_", ddTypes.aInteger)
            .Column("day_", ddTypes.aInteger)
            .Column("vatno", ddTypes.aInteger)
            .Column("vatrekonno", ddTypes.aInteger)
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("max_auditno", ddTypes.aInteger)
            .Column("last_modified", ddTypes.aDateTime)
            .Column("branchno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
