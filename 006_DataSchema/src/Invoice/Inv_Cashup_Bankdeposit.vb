Namespace Invoice
Public Class Inv_Cashup_Bankdeposit
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_cashup_bankdeposit")
        With tbl
            .PrimaryKey("bankdepositno", ddTypes.aInteger)
            .Column("bank_name", ddTypes.aString).Length(255)
            .Column("datum", ddTypes.aDate)
            .Column("bank_accountno", ddTypes.aString).Length(255)
            .Column("note_10", ddTypes.aDecimal).Precision(12, 2)
            .Column("note_20", ddTypes.aDecimal).Precision(12, 2)
            .Column("note_50", ddTypes.aDecimal).Precision(12, 2)
            .Column("note_100", ddTypes.aDecimal).Precision(12, 2)
            .Column("note_200", ddTypes.aDecimal).Precision(12, 2)
            .Column("coins", ddTypes.aDecimal).Precision(12, 2)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("completed", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
