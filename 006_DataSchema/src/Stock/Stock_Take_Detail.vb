Namespace Stock
Public Class Stock_Take_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_take_detail")
        With tbl
            .PrimaryKey("takedetailno", ddTypes.aInteger)
            .Column("counted", ddTypes.aDecimal).Precision(12, 4)
            .Column("onhand", ddTypes.aDecimal).Precision(12, 4)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("takeno", ddTypes.aInteger).ForeignKey("stock_take", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("stockcode", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(255)
            .Column("barcode", ddTypes.aString).Length(255)
            .Column("costextend", ddTypes.aDecimal).Precision(12, 2)
            .Column("pr10inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("pr10incext", ddTypes.aDecimal).Precision(12, 2)
            .Column("pr10markuponcost", ddTypes.aDecimal).Precision(12, 2)
            .Column("costprice", ddTypes.aDecimal).Precision(18, 4)
            .Column("bin", ddTypes.aString).Length(255)
            .Column("stgroupdescr", ddTypes.aString).Length(255)
            .Column("isactive", ddTypes.aBoolean)
            .Column("pr10exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("pr10excext", ddTypes.aDecimal).Precision(12, 2)
            .Column("brandname", ddTypes.aString).Length(255)
            .Column("unit_name", ddTypes.aString).Length(255)
            .Column("has_serialnumber", ddTypes.aBoolean)
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("reserved", ddTypes.aDecimal).Precision(12, 4)
            .Column("confirmed_demand", ddTypes.aDecimal).Precision(12, 4)
        End With
        Return tbl
    End Function
End Class
End Namespace
