Namespace Stock
Public Class St_Bill_Of_Material
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bill_of_material")
        With tbl
            .PrimaryKey("bomno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("quantity", ddTypes.aDecimal).Precision(12, 2)
            .Column("breakup_use_comp_costprice", ddTypes.aBoolean)
            .Column("receiving_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
        End With
        Return tbl
    End Function
End Class
End Namespace
