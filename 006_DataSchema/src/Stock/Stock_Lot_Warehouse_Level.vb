Namespace Stock
Public Class Stock_Lot_Warehouse_Level
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_lot_warehouse_level")
        With tbl
            .PrimaryKey("lotwarehouselevelno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("quantity_on_hand", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_reserved", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_available", ddTypes.aDecimal).Precision(14, 6)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
