Namespace Invoice
Public Class Inv_Summary_Day
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_summary_day")
        With tbl
            .PrimaryKey("invsummaryday_no", ddTypes.aInteger)
            .Column("year_", ddTypes.aInteger)
            .Column("month_", ddTypes.aInteger)
            .Column("day_", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 4)
            .Column("turnover", ddTypes.aDecimal).Precision(12, 2)
            .Column("profit", ddTypes.aDecimal).Precision(12, 2)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
        End With
        Return tbl
    End Function
End Class
End Namespace
