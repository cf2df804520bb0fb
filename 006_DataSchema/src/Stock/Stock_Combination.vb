Namespace Stock
Public Class Stock_Combination
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_combination")
        With tbl
            .PrimaryKey("stockcombinationno", ddTypes.aInteger)
            .Column("masterstockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("linkedstockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("linkedunitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("is_default", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
