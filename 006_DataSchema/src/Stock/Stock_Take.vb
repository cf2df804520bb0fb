Namespace Stock
Public Class Stock_Take
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_take")
        With tbl
            .PrimaryKey("takeno", ddTypes.aInteger)
            .Column("date_generated", ddTypes.aDate)
            .Column("description", ddTypes.aString).Length(150)
            .Column("total", ddTypes.aDecimal).Precision(12, 2)
            .Column("adjustmentaccount", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("is_processed", ddTypes.aBoolean)
            .Column("warehouse_name", ddTypes.aString).Length(255)
            .Column("createdby", ddTypes.aInteger).ForeignKey("employees")
            .Column("postedby", ddTypes.aInteger).ForeignKey("employees")
            .Column("date_posted", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
