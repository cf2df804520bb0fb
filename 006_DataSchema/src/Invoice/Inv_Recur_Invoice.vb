Namespace Invoice
Public Class Inv_Recur_Invoice
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_recur_invoice")
        With tbl
            .PrimaryKey("recurinvoiceno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("discount_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_percent", ddTypes.aDecimal).Precision(12, 2)
            .Column("invoiceamt", ddTypes.aDecimal).Precision(12, 2)
            .Column("memo", ddTypes.aString).Length(255)
            .Column("note", ddTypes.aString).Length(100)
            .Column("orderno", ddTypes.aString).Length(50)
            .Column("repno", ddTypes.aInteger).ForeignKey("employees")
            .Column("taxtotal", ddTypes.aDecimal).Precision(12, 2)
            .Column("totalex", ddTypes.aDecimal).Precision(12, 2)
            .Column("totalinc", ddTypes.aDecimal).Precision(12, 2)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("editdate", ddTypes.aDateTime)
            .Column("begin_date", ddTypes.aDate)
            .Column("end_date", ddTypes.aDate)
            .Column("last_processed", ddTypes.aDateTime)
            .Column("next_date", ddTypes.aDate)
            .Column("interval", ddTypes.aInteger)
            .Column("is_auto_escalation", ddTypes.aBoolean)
            .Column("escalation_date", ddTypes.aDate)
            .Column("escalation_interval", ddTypes.aInteger)
            .Column("escalation_percentage", ddTypes.aDecimal).Precision(12, 2)
            .Column("renewal_date", ddTypes.aDate)
            .Column("is_contract_paid", ddTypes.aBoolean)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("taxsystemno", ddTypes.aInteger).ForeignKey("c_tax_system")
            .Column("intervaltype", ddTypes.aString).Length(10)
            .Column("last_invoice_date", ddTypes.aDate)
            .Column("last_invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("commission_customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("commission_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("commission_glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
        End With
        Return tbl
    End Function
End Class
End Namespace
