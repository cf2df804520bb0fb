Namespace Quote
Public Class Quotedetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quotedetail")
        With tbl
            .PrimaryKey("quotedetailno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("lookupcode", ddTypes.aString).Length(50)
            .Column("note", ddTypes.aString).Length(60)
            .Column("orderer", ddTypes.aInteger)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("quoteno", ddTypes.aInteger).ForeignKey("quote", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("stock_unit", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitprice_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitprice_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("is_won", ddTypes.aBoolean)
            .Column("is_grouper", ddTypes.aBoolean)
            .Column("group_heading", ddTypes.aString).Length(255)
            .Column("description_long", ddTypes.aText)
            .Column("sending_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("is_return", ddTypes.aBoolean)
            .Column("inv_rule_actionno", ddTypes.aInteger).ForeignKey("inv_rule_action")
            .Column("is_tradein", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
