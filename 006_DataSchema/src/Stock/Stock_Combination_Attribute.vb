Namespace Stock
Public Class Stock_Combination_Attribute
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_combination_attribute")
        With tbl
            .PrimaryKey("stcomboattribno", ddTypes.aInteger)
            .Column("stockcombinationno", ddTypes.aInteger).ForeignKey("stock_combination", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("stock_attribute_no", ddTypes.aInteger).ForeignKey("stock_attribute")
            .Column("stock_attribute_value_no", ddTypes.aInteger).ForeignKey("stock_attribute_value")
        End With
        Return tbl
    End Function
End Class
End Namespace
