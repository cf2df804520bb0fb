Namespace Invoice
Public Class Inv_Creditnote_Detail_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_creditnote_detail_serial")
        With tbl
            .PrimaryKey("creditnotedetailserialno", ddTypes.aInteger)
            .Column("creditnotedetailno", ddTypes.aInteger).ForeignKey("inv_creditnote_detail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("serialno", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
