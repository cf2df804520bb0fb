Namespace Invoice
Public Class Inv_Creditnote_Detail_Lot
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_creditnote_detail_lot")
        With tbl
            .PrimaryKey("creditnotedetaillotno", ddTypes.aInteger)
            .Column("creditnotedetailno", ddTypes.aInteger).ForeignKey("inv_creditnote_detail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
        End With
        Return tbl
    End Function
End Class
End Namespace
