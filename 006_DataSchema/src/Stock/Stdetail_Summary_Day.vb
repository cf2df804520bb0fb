Namespace Stock
Public Class Stdetail_Summary_Day
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stdetail_summary_day")
        With tbl
            .PrimaryKey("summarydayno", ddTypes.aInteger)
            .Column("year_", ddTypes.aInteger)
            .Column("month_", ddTypes.aInteger)
            .Column("day_", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 4)
            .Column("stockno", ddTypes.aInteger)
            .Column("warehouseno", ddTypes.aInteger)
            .Column("module", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
