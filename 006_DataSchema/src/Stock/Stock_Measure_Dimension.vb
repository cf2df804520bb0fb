Namespace Stock
Public Class Stock_Measure_Dimension
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_measure_dimension")
        With tbl
            .PrimaryKey("measuredimensionno", ddTypes.aInteger)
            .Column("measureno", ddTypes.aInteger).ForeignKey("stock_measure", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("dimension_value", ddTypes.aDecimal).Precision(8, 4)
            .Column("dimension_name", ddTypes.aString).Length(255)
            .Column("is_readonly", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
