Namespace Stock
Public Class Stock_Wh_Transfer_Order
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_wh_transfer_order")
        With tbl
            .PrimaryKey("orderno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("description", ddTypes.aString).Length(255)
            .Column("send_datetime", ddTypes.aDateTime)
            .Column("send_userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("receive_datetime", ddTypes.aDateTime)
            .Column("receive_userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("is_sent", ddTypes.aBoolean)
            .Column("is_received", ddTypes.aBoolean)
            .Column("sending_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("receiving_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("transit_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("sending_branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("receiving_branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("total_qty", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_external", ddTypes.aBoolean)
            .Column("external_accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("custom_bool1", ddTypes.aBoolean)
            .Column("custom_bool2", ddTypes.aBoolean)
            .Column("created_datetime", ddTypes.aDateTime)
            .Column("created_userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("tag", ddTypes.aString).Length(255)
            .Column("prodrunno", ddTypes.aInteger).ForeignKey("st_bom_production_run")
            .Column("is_approved", ddTypes.aBoolean)
            .Column("approvedbyno", ddTypes.aInteger).ForeignKey("employees")
            .Column("approved_datetime", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
