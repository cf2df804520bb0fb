Namespace Stock
Public Class Stock_Status
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_status")
        With tbl
            .PrimaryKey("stockstatusno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("webshop_instock_description", ddTypes.aString).Length(255)
            .Column("webshop_backorder_description", ddTypes.aString).Length(255)
            .Column("webshop_supplierhasstock_descr", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
