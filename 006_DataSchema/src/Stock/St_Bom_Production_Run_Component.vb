Namespace Stock
Public Class St_Bom_Production_Run_Component
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bom_production_run_component")
        With tbl
            .PrimaryKey("prodruncomponentno", ddTypes.aInteger)
            .Column("bomno", ddTypes.aInteger).ForeignKey("st_bill_of_material")
            .Column("prodrunno", ddTypes.aInteger).ForeignKey("st_bom_production_run", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("stock_description", ddTypes.aString).Length(255)
            .Column("stock_code", ddTypes.aString).Length(255)
            .Column("unit_desription", ddTypes.aString).Length(255)
            .Column("quantity", ddTypes.aDecimal).Precision(16, 4)
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("warehouse_desription", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
            .Column("quantity_raw", ddTypes.aDecimal).Precision(16, 4)
            .Column("quantity_final", ddTypes.aDecimal).Precision(16, 4)
            .Column("quantity_allocated", ddTypes.aDecimal).Precision(16, 4)
        End With
        Return tbl
    End Function
End Class
End Namespace
