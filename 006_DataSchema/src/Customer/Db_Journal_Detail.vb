Namespace Customer
Public Class Db_Journal_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_journal_detail")
        With tbl
            .PrimaryKey("custjournaldetailno", ddTypes.aInteger)
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("custjournalno", ddTypes.aInteger).ForeignKey("db_journal", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("debit", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(60)
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("note", ddTypes.aString).Length(60)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("transdate", ddTypes.aDate)
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("settlement_discount_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
        End With
        Return tbl
    End Function
End Class
End Namespace
