Namespace Stock
Public Class St_Goods_Receiving_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_goods_receiving_serial")
        With tbl
            .PrimaryKey("grvserialno", ddTypes.aInteger)
            .Column("grvdetailno", ddTypes.aInteger).ForeignKey("st_goods_receiving_detail")
            .Column("grvno", ddTypes.aInteger)
            .Column("serial", ddTypes.aString).Length(100)
            .Column("expiry_date", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
