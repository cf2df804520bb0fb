Namespace Quote
Public Class Qu_Sales_Order_Lot
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("qu_sales_order_lot")
        With tbl
            .PrimaryKey("salesorderlotno", ddTypes.aInteger)
            .Column("salesorderdetailno", ddTypes.aInteger).ForeignKey("qu_sales_order_detail")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_invoiced", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_allocated", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_packed", ddTypes.aDecimal).Precision(18, 6)
        End With
        Return tbl
    End Function
End Class
End Namespace
