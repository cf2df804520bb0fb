Namespace Stock
Public Class St_Order_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_order_detail")
        With tbl
            .PrimaryKey("orderdetailno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
            .Column("discount_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 4)
            .Column("line_total_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("orderno", ddTypes.aInteger).ForeignKey("st_order", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_arrived", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_cancelled", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_mainunit", ddTypes.aDecimal).Precision(12, 2)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unit_price_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unit_price_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("description_long", ddTypes.aText)
            .Column("jobdetailno", ddTypes.aInteger).ForeignKey("jobdetails")
        End With
        Return tbl
    End Function
End Class
End Namespace
