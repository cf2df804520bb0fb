Namespace Quote
Public Class Qu_Sales_Order_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("qu_sales_order_serial")
        With tbl
            .PrimaryKey("salesorderserialno", ddTypes.aInteger)
            .Column("salesorderdetailno", ddTypes.aInteger).ForeignKey("qu_sales_order_detail")
            .Column("serial", ddTypes.aString).Length(50)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
        End With
        Return tbl
    End Function
End Class
End Namespace
