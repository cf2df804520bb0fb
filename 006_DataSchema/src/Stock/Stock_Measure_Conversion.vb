Namespace Stock
Public Class Stock_Measure_Conversion
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_measure_conversion")
        With tbl
            .PrimaryKey("measureconversionno", ddTypes.aInteger)
            .Column("measureno", ddTypes.aInteger).ForeignKey("stock_measure", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("conversion_factor", ddTypes.aDecimal).Precision(8, 4)
            .Column("conversion_measure", ddTypes.aInteger).ForeignKey("stock_measure", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
