Namespace Stock
Public Class St_Goods_Receiving
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_goods_receiving")
        With tbl
            .PrimaryKey("grvno", ddTypes.aInteger)
            .Column("arrived_date", ddTypes.aDate)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("completed", ddTypes.aBoolean)
            .Column("courier_amount_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_amount_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_amount_vat", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_waybillno", ddTypes.aString).Length(100)
            .Column("courierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("discount_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_percent", ddTypes.aDecimal).Precision(12, 4)
            .Column("edit_user", ddTypes.aInteger).ForeignKey("employees")
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("note", ddTypes.aString).Length(200)
            .Column("orderno", ddTypes.aInteger).ForeignKey("st_order")
            .Column("rounding", ddTypes.aDecimal).Precision(12, 2)
            .Column("supplier_docno", ddTypes.aString).Length(100)
            .Column("supplier_invoice_total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("supplier_invtotalinc_beforedisc", ddTypes.aDecimal).Precision(12, 2)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("total_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("supplier_invoice_date", ddTypes.aDate)
            .Column("supplier_invoice_currencyno", ddTypes.aInteger).ForeignKey("c_currency")
            .Column("supplier_invoice_currency_roe", ddTypes.aDecimal).Precision(12, 2)
            .Column("receiving_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("total_costs_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("total_supplier_due", ddTypes.aDecimal).Precision(12, 2)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("distribute_cost_method", ddTypes.aString).Length(10)
            .Column("is_labels_printed", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
