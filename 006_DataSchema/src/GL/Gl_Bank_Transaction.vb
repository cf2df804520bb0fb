Namespace GL
Public Class Gl_Bank_Transaction
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_bank_transaction")
        With tbl
            .PrimaryKey("banktransno", ddTypes.aInteger)
            .Column("bankno", ddTypes.aInteger).ForeignKey("gl_bank", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("datum", ddTypes.aDate)
            .Column("transactionid", ddTypes.aString).Length(255)
            .Column("transactionhash", ddTypes.aString).Length(255)
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("memo", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
