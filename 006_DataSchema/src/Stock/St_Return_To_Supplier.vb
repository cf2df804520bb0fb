Namespace Stock
Public Class St_Return_To_Supplier
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_return_to_supplier")
        With tbl
            .PrimaryKey("rtsno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("courier_amount_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_amount_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_amount_vat", ddTypes.aDecimal).Precision(12, 2)
            .Column("courier_waybill_date", ddTypes.aDate)
            .Column("courier_waybillno", ddTypes.aString).Length(100)
            .Column("courierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("customer_contact", ddTypes.aString).Length(150)
            .Column("customer_name", ddTypes.aString).Length(100)
            .Column("datum", ddTypes.aDate)
            .Column("description", ddTypes.aString).Length(200)
            .Column("edit_user", ddTypes.aInteger).ForeignKey("employees")
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("grvno", ddTypes.aInteger).ForeignKey("st_goods_receiving")
            .Column("is_letter_alone", ddTypes.aBoolean)
            .Column("jobno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("note", ddTypes.aString).Length(200)
            .Column("returned", ddTypes.aBoolean)
            .Column("sent", ddTypes.aBoolean)
            .Column("supplier_docdate", ddTypes.aDate)
            .Column("supplier_docno", ddTypes.aString).Length(100)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("total_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("sending_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("is_pending", ddTypes.aBoolean)
            .Column("custom_bool_1", ddTypes.aBoolean)
            .Column("custom_bool_2", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
