Namespace Invoice
Public Class Inv_Cashup_Till_Link
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_cashup_till_link")
        With tbl
            .PrimaryKey("linkno", ddTypes.aInteger)
            .Column("cashuptillno", ddTypes.aInteger).ForeignKey("inv_cashup_till", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
        End With
        Return tbl
    End Function
End Class
End Namespace
