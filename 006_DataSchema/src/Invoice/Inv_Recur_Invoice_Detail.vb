Namespace Invoice
Public Class Inv_Recur_Invoice_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_recur_invoice_detail")
        With tbl
            .PrimaryKey("recurinvoicedetailno", ddTypes.aInteger)
            .Column("recurinvoiceno", ddTypes.aInteger).ForeignKey("inv_recur_invoice", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("description", ddTypes.aString).Length(255)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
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
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("is_grouper", ddTypes.aBoolean)
            .Column("group_heading", ddTypes.aString).Length(255)
            .Column("description_long", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
