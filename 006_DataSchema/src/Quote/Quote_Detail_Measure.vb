Namespace Quote
Public Class Quote_Detail_Measure
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quote_detail_measure")
        With tbl
            .PrimaryKey("quotedetailmeasureno", ddTypes.aInteger)
            .Column("quotedetailno", ddTypes.aInteger).ForeignKey("quotedetail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("measureconversionno", ddTypes.aInteger).ForeignKey("stock_measure_conversion")
            .Column("raw_qty", ddTypes.aDecimal).Precision(18, 6)
            .Column("rounded_qty", ddTypes.aDecimal).Precision(18, 6)
            .Column("dimension_store", ddTypes.aString).Length(1000)
        End With
        Return tbl
    End Function
End Class
End Namespace
