Namespace GL
Public Class Gl_Cash_Journal_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_cash_journal_detail")
        With tbl
            .PrimaryKey("journaldetailno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("debit", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(60)
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("journalno", ddTypes.aInteger).ForeignKey("gl_cash_journal", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("note", ddTypes.aString).Length(60)
            .Column("quantity1", ddTypes.aInteger)
            .Column("quantity2", ddTypes.aDecimal).Precision(6, 4)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("sequenceno", ddTypes.aInteger)
            .Column("transdate", ddTypes.aDate)
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
        End With
        Return tbl
    End Function
End Class
End Namespace
