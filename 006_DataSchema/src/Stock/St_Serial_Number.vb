Namespace Stock
Public Class St_Serial_Number
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_serial_number")
        With tbl
            .PrimaryKey("serialnumno", ddTypes.aInteger)
            .Column("creditnoteno", ddTypes.aInteger).ForeignKey("inv_creditnote")
            .Column("grvno", ddTypes.aInteger).ForeignKey("st_goods_receiving")
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("rtsno", ddTypes.aInteger).ForeignKey("st_return_to_supplier")
            .Column("serialno", ddTypes.aString).Length(50)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("memo", ddTypes.aText)
            .Column("bom_prod_runno", ddTypes.aInteger).ForeignKey("st_bom_production_run")
            .Column("bomno", ddTypes.aInteger).ForeignKey("st_bill_of_material")
            .Column("stadjno", ddTypes.aInteger).ForeignKey("st_adjustment")
            .Column("salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order")
            .Column("expiry_date", ddTypes.aDate)
            .Column("wh_transfer_orderno", ddTypes.aInteger).ForeignKey("stock_wh_transfer_order")
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("takeno", ddTypes.aInteger).ForeignKey("stock_take")
            .Column("is_lost", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
