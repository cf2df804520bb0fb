Namespace Stock
Public Class St_Order
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_order")
        With tbl
            .PrimaryKey("orderno", ddTypes.aInteger)
            .Column("edit_user", ddTypes.aInteger).ForeignKey("employees")
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("is_arrived", ddTypes.aBoolean)
            .Column("is_arrived_partial", ddTypes.aBoolean)
            .Column("is_ordered", ddTypes.aBoolean)
            .Column("note", ddTypes.aString).Length(200)
            .Column("ordered_date", ddTypes.aDate)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("total_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("total_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("estimated_time_arrival", ddTypes.aDateTime)
            .Column("is_supporting_docs_received", ddTypes.aBoolean)
            .Column("is_cancelled", ddTypes.aBoolean)
            .Column("is_approved", ddTypes.aBoolean)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("internalnote", ddTypes.aString).Length(4000)
            .Column("custom_bool1", ddTypes.aBoolean)
            .Column("custom_bool2", ddTypes.aBoolean)
            .Column("custom_bool3", ddTypes.aBoolean)
            .Column("is_rfq", ddTypes.aBoolean)
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("created_date", ddTypes.aDate)
            .Column("brisavex_customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("is_brisavex_ready", ddTypes.aBoolean)
            .Column("prodrunno", ddTypes.aInteger).ForeignKey("st_bom_production_run")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
        End With
        Return tbl
    End Function
End Class
End Namespace
