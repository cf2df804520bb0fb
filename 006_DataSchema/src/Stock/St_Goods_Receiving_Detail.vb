Namespace Stock
Public Class St_Goods_Receiving_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_goods_receiving_detail")
        With tbl
            .PrimaryKey("grvdetailno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_cost", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(150)
            .Column("discount_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_amount_vat", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_amount_line", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_amount_line_incl", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 4)
            .Column("grvno", ddTypes.aInteger).ForeignKey("st_goods_receiving", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("line_total_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("orderdetailno", ddTypes.aInteger).ForeignKey("st_order_detail")
            .Column("quantity_arrived", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_expected", ddTypes.aDecimal).Precision(18, 6)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unit_price_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unit_price_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("currency_amount_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_notrounded", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_cost_taxamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lot_expiry", ddTypes.aDate)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("receiving_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("accountno_stock", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("label_count", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
