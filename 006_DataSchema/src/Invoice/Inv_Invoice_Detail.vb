Namespace Invoice
Public Class Inv_Invoice_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_invoice_detail")
        With tbl
            .PrimaryKey("invoicedetailno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("linetotal_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("lookupcode", ddTypes.aString).Length(50)
            .Column("note", ddTypes.aString).Length(60)
            .Column("orderer", ddTypes.aInteger)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("stock_unit", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitprice_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitprice_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("giftvoucherno", ddTypes.aString).Length(255)
            .Column("discount_on_total", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_min_totaldisc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_discount_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_notrounded", ddTypes.aDecimal).Precision(12, 2)
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("jobcarddetailno", ddTypes.aInteger).ForeignKey("jobdetails")
            .Column("salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order")
            .Column("salesorderdetailno", ddTypes.aInteger).ForeignKey("qu_sales_order_detail")
            .Column("quoteno", ddTypes.aInteger).ForeignKey("quote")
            .Column("quotedetailno", ddTypes.aInteger).ForeignKey("quotedetail")
            .Column("is_grouper", ddTypes.aBoolean)
            .Column("group_heading", ddTypes.aString).Length(255)
            .Column("description_long", ddTypes.aText)
            .Column("sending_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("is_return", ddTypes.aBoolean)
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("external_entityno", ddTypes.aInteger).ForeignKey("core_brisavex_entitytype")
            .Column("external_id", ddTypes.aString).Length(255)
            .Column("quantity_collected", ddTypes.aDecimal).Precision(18, 6)
            .Column("quantity_creditnoted", ddTypes.aDecimal).Precision(18, 6)
            .Column("is_tradein", ddTypes.aBoolean)
            .Column("last_purchase_cost", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
