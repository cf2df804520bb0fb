Namespace Stock
Public Class Stock_Volume_Discount
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_volume_discount")
        With tbl
            .PrimaryKey("stock_volume_discountno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("level1_qty", ddTypes.aDecimal).Precision(12, 2)
            .Column("level1_discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("level2_qty", ddTypes.aDecimal).Precision(12, 2)
            .Column("level2_discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("level3_qty", ddTypes.aDecimal).Precision(12, 2)
            .Column("level3_discount_perc", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
