Namespace Stock
Public Class Stock_Attribute
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_attribute")
        With tbl
            .PrimaryKey("stock_attribute_no", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("type", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
