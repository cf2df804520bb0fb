Namespace Stock
Public Class St_Bill_Of_Material_Component
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bill_of_material_component")
        With tbl
            .PrimaryKey("bomcomponentno", ddTypes.aInteger)
            .Column("bomno", ddTypes.aInteger).ForeignKey("st_bill_of_material", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("quantity_raw", ddTypes.aDecimal).Precision(16, 4)
            .Column("shrinkage_perc", ddTypes.aDecimal).Precision(16, 4)
            .Column("quantity_final", ddTypes.aDecimal).Precision(16, 4)
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("orderer", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
