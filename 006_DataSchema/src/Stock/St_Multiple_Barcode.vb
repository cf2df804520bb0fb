Namespace Stock
Public Class St_Multiple_Barcode
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_multiple_barcode")
        With tbl
            .PrimaryKey("stmbno", ddTypes.aInteger)
            .Column("barcode", ddTypes.aString).Length(25)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("note", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
