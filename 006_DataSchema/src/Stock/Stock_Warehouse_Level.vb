Namespace Stock
Public Class Stock_Warehouse_Level
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_warehouse_level")
        With tbl
            .PrimaryKey("warehouselevelno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("quantity_on_hand", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_reserved", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_available", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_order", ddTypes.aDecimal).Precision(14, 6)
            .Column("sales_avg", ddTypes.aDecimal).Precision(12, 2)
            .Column("reorderlevel", ddTypes.aDecimal).Precision(14, 6)
            .Column("maxlevel", ddTypes.aDecimal).Precision(14, 6)
            .Column("minlevel", ddTypes.aDecimal).Precision(14, 6)
            .Column("maxlevel_suggested", ddTypes.aDecimal).Precision(14, 6)
            .Column("minlevel_suggested", ddTypes.aDecimal).Precision(14, 6)
            .Column("qty_order_suggested_static", ddTypes.aDecimal).Precision(14, 6)
            .Column("qty_order_suggested_regression", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_on_order", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_confirmed_demand", ddTypes.aDecimal).Precision(14, 6)
            .Column("prediction_growth", ddTypes.aDecimal).Precision(14, 6)
            .Column("prediction_accuracy", ddTypes.aDecimal).Precision(14, 6)
            .Column("prediction_next_month_sales", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_shortage", ddTypes.aDecimal).Precision(14, 6)
            .Column("prediction_next_month_manufact", ddTypes.aDecimal).Precision(14, 6)
            .Column("manufact_needed_conf_demand", ddTypes.aDecimal).Precision(14, 6)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
