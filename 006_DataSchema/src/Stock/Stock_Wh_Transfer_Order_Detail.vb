Namespace Stock
Public Class Stock_Wh_Transfer_Order_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_wh_transfer_order_detail")
        With tbl
            .PrimaryKey("orderdetailno", ddTypes.aInteger)
            .Column("orderno", ddTypes.aInteger).ForeignKey("stock_wh_transfer_order", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("quantity_sent", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_received", ddTypes.aDecimal).Precision(18, 6)
            .Column("stcode", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(150)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("quantity_requested", ddTypes.aDecimal).Precision(18, 6)
            .Column("note", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
