Namespace Stock
Public Class St_Bom_Production_Run
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bom_production_run")
        With tbl
            .PrimaryKey("prodrunno", ddTypes.aInteger)
            .Column("bomno", ddTypes.aInteger).ForeignKey("st_bill_of_material")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("description", ddTypes.aString).Length(255)
            .Column("mode", ddTypes.aString).Length(255)
            .Column("mode_description", ddTypes.aString).Length(255)
            .Column("quantity", ddTypes.aDecimal).Precision(12, 2)
            .Column("receiving_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("is_complete", ddTypes.aBoolean)
            .Column("production_date", ddTypes.aDate)
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("is_approved", ddTypes.aBoolean)
            .Column("approved_by", ddTypes.aInteger).ForeignKey("employees")
            .Column("approved_date", ddTypes.aDateTime)
            .Column("start_date", ddTypes.aDateTime)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
        End With
        Return tbl
    End Function
End Class
End Namespace
