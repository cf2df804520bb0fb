Namespace Stock
Public Class St_Return_To_Supplier_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_return_to_supplier_detail")
        With tbl
            .PrimaryKey("rtsdetailno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(150)
            .Column("discount_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 4)
            .Column("line_total_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("rtsno", ddTypes.aInteger).ForeignKey("st_return_to_supplier", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("grvdetailno", ddTypes.aInteger).ForeignKey("st_goods_receiving_detail")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unit_price_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unit_price_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("sending_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("quantity_moved", ddTypes.aDecimal).Precision(12, 2)
            .Column("accountno_stock", ddTypes.aInteger).ForeignKey("glaccount")
        End With
        Return tbl
    End Function
End Class
End Namespace
