Namespace Invoice
Public Class Inv_Creditnote_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_creditnote_detail")
        With tbl
            .PrimaryKey("creditnotedetailno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("creditnoteno", ddTypes.aInteger).ForeignKey("inv_creditnote", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("description", ddTypes.aString).Length(255)
            .Column("linetotal_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("lookupcode", ddTypes.aString).Length(50)
            .Column("note", ddTypes.aString).Length(60)
            .Column("orderer", ddTypes.aInteger)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("stock_unit", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitprice_exc", ddTypes.aMoneyDetail)
            .Column("unitprice_inc", ddTypes.aMoneyDetail)
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("invoice_qty", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_discount_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_on_total", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_min_totaldisc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_notrounded", ddTypes.aDecimal).Precision(12, 2)
            .Column("receiving_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("description_long", ddTypes.aText)
            .Column("is_return", ddTypes.aBoolean)
            .Column("giftvoucherno", ddTypes.aString).Length(255)
            .Column("last_purchase_cost", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
