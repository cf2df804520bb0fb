Namespace Stock
Public Class Stock_Wh_Transfer_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_wh_transfer_serial")
        With tbl
            .PrimaryKey("sadjserialno", ddTypes.aInteger)
            .Column("detailno", ddTypes.aInteger).ForeignKey("stock_wh_transfer_order_detail")
            .Column("serial", ddTypes.aString).Length(100)
            .Column("is_received", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
