Namespace Stock
Public Class St_Goods_Receiving_Cost
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_goods_receiving_cost")
        With tbl
            .PrimaryKey("grvcostno", ddTypes.aInteger)
            .Column("grvno", ddTypes.aInteger).ForeignKey("st_goods_receiving", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("amount_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(255)
            .Column("currencyno", ddTypes.aInteger).ForeignKey("c_currency")
            .Column("currency_rate_of_exchange", ddTypes.aDecimal).Precision(12, 2)
            .Column("currency_amount_exc", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
