Namespace History
''' <summary>
''' Copy of each inv_invoice_detail row deleted, stamped with c_modified by a trigger.
''' </summary>
Public Class Hs_Del_Inv_Invoice_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("hs_del_inv_invoice_detail")
        With tbl
            .PrimaryKey("invoicedetailno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("invoiceno", ddTypes.aInteger)
            .Column("linetotal_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("lookupcode", ddTypes.aString).Length(255)
            .Column("note", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
            .Column("quantity", ddTypes.aDecimal).Precision(12, 2)
            .Column("stock_unit", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger)
            .Column("unitprice_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitprice_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vattype", ddTypes.aInteger)
            .Column("giftvoucherno", ddTypes.aString).Length(255)
            .Column("discount_on_total", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_min_totaldisc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_discount_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_exc_notrounded", ddTypes.aDecimal).Precision(12, 2)
            .Column("jobcardno", ddTypes.aInteger)
            .Column("jobcarddetailno", ddTypes.aInteger)
            .Column("salesorderno", ddTypes.aInteger)
            .Column("salesorderdetailno", ddTypes.aInteger)
            .Column("quoteno", ddTypes.aInteger)
            .Column("quotedetailno", ddTypes.aInteger)
            .Column("is_grouper", ddTypes.aBoolean)
            .Column("group_heading", ddTypes.aString).Length(255)
            .Column("description_long", ddTypes.aText)
            .Column("sending_warehouseno", ddTypes.aInteger)
            .Column("is_return", ddTypes.aBoolean)
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger)
            .Column("external_entityno", ddTypes.aInteger)
            .Column("external_id", ddTypes.aString).Length(255)
            .Column("quantity_collected", ddTypes.aDecimal).Precision(12, 2)
            .Column("quantity_creditnoted", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_tradein", ddTypes.aBoolean)
            .Column("last_purchase_cost", ddTypes.aDecimal).Precision(12, 2)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl.Trigger(HsDel.Trigger(tbl, "inv_invoice_detail"))
    End Function
End Class
End Namespace
