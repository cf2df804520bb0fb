Namespace Stock
Public Class Stock_Global_Level
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_global_level")
        With tbl
            .PrimaryKey("globallevelno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("quantity_on_hand", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_reserved", ddTypes.aDecimal).Precision(14, 6)
            .Column("quantity_available", ddTypes.aDecimal).Precision(14, 6)
            .Column("last_grvno", ddTypes.aInteger).ForeignKey("st_goods_receiving")
            .Column("last_wtono", ddTypes.aInteger).ForeignKey("stock_wh_transfer_order")
            .Column("purchase_order_first_eta", ddTypes.aDate)
            .Column("salesorder_shortfall_byalloc", ddTypes.aDecimal).Precision(14, 6)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
