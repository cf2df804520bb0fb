Namespace Stock
Public Class Stock_Warehouse
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_warehouse")
        With tbl
            .PrimaryKey("warehouseno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("address", ddTypes.aText)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("is_active", ddTypes.aBoolean)
            .Column("packing_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("email", ddTypes.aString).Length(200)
        End With
        Return tbl
    End Function
End Class
End Namespace
