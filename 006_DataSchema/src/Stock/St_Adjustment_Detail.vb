Namespace Stock
Public Class St_Adjustment_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_adjustment_detail")
        With tbl
            .PrimaryKey("stadjdetailno", ddTypes.aInteger)
            .Column("stadjno", ddTypes.aInteger).ForeignKey("st_adjustment", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("description", ddTypes.aString).Length(150)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("quantitydiff", ddTypes.aDecimal).Precision(12, 2)
            .Column("adjustmentcost", ddTypes.aDecimal).Precision(12, 2)
            .Column("stcode", ddTypes.aString).Length(255)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("current_costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("onhand", ddTypes.aDecimal).Precision(18, 6)
            .Column("onhand_global", ddTypes.aDecimal).Precision(18, 6)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
        End With
        Return tbl
    End Function
End Class
End Namespace
