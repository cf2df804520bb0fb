Namespace Invoice
Public Class Inv_Cashup_Till_Count
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_cashup_till_count")
        With tbl
            .PrimaryKey("countno", ddTypes.aInteger)
            .Column("cashuptillno", ddTypes.aInteger).ForeignKey("inv_cashup_till", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("type", ddTypes.aString).Length(10)
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
