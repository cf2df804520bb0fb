Namespace Stock
Public Class Stock_Supplier
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_supplier")
        With tbl
            .PrimaryKey("stsupplierno", ddTypes.aInteger)
            .Column("allow_purchase", ddTypes.aBoolean)
            .Column("guarantee", ddTypes.aString).Length(50)
            .Column("list_date", ddTypes.aDate)
            .Column("list_price", ddTypes.aDecimal).Precision(12, 2)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("supplier_stcode", ddTypes.aString).Length(100)
            .Column("do_not_use", ddTypes.aBoolean)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("guarantee_months", ddTypes.aInteger)
            .Column("has_stock", ddTypes.aBoolean)
            .Column("stock_onhand", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_preferred_supplier", ddTypes.aBoolean)
            .Column("nota", ddTypes.aText)
            .Column("last_purchased", ddTypes.aDate)
            .Column("next_order_qty", ddTypes.aDecimal).Precision(12, 2)
            .Column("list_currencyno", ddTypes.aInteger).ForeignKey("c_currency")
            .Column("list_price_currency", ddTypes.aDecimal).Precision(12, 2)
            .Column("price_includes_shipping", ddTypes.aBoolean)
            .Column("recommended_price", ddTypes.aDecimal).Precision(12, 2)
            .Column("reference_price", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
