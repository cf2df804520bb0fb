Namespace Stock
Public Class Stock_Attribute_Link
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_attribute_link")
        With tbl
            .PrimaryKey("stock_attribute_link_no", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("stock_attribute_no", ddTypes.aInteger).ForeignKey("stock_attribute", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("is_attribute", ddTypes.aBoolean)
            .Column("is_feature", ddTypes.aBoolean)
            .Column("atr_value", ddTypes.aString).Length(255)
            .Column("stock_attribute_value_no", ddTypes.aInteger).ForeignKey("stock_attribute_value")
        End With
        Return tbl
    End Function
End Class
End Namespace
