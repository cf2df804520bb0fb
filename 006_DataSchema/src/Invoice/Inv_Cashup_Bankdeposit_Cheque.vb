Namespace Invoice
Public Class Inv_Cashup_Bankdeposit_Cheque
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_cashup_bankdeposit_cheque")
        With tbl
            .PrimaryKey("bankdepositchequeno", ddTypes.aInteger)
            .Column("bankdepositno", ddTypes.aInteger).ForeignKey("inv_cashup_bankdeposit", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("chequeno", ddTypes.aString).Length(255)
            .Column("customer_name", ddTypes.aString).Length(255)
            .Column("bankbranchno", ddTypes.aInteger).ForeignKey("c_bankbranches")
            .Column("bankbranchcode", ddTypes.aString).Length(255)
            .Column("cheque_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("nota", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
