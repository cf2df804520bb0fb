' Declares the stock_attribute_value table for the data dictionary: schema builds a ddTable keyed
' by an integer, linked to stock_attribute, with two 255-length text values, an ordering integer
' and a byte column.
Namespace Stock
Public Class Stock_Attribute_Value
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_attribute_value")
        With tbl
            .PrimaryKey("stock_attribute_value_no", ddTypes.aInteger)
            ' The CASCADE delete action removes these values when their stock_attribute row is
            ' deleted.
            .Column("stock_attribute_no", ddTypes.aInteger).ForeignKey("stock_attribute", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("atr_value", ddTypes.aString).Length(255)
            .Column("atr_value2", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
            .Column("imagebits", ddTypes.aByte)
        End With
        Return tbl
    End Function
End Class
End Namespace
