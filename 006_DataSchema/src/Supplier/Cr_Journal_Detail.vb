Namespace Supplier
Public Class Cr_Journal_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_journal_detail")
        With tbl
            .PrimaryKey("crjrnldetailno", ddTypes.aInteger)
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("crjrnlno", ddTypes.aInteger).ForeignKey("cr_journal", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("debit", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(60)
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("note", ddTypes.aString).Length(60)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("transdate", ddTypes.aDate)
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
        End With
        Return tbl
    End Function
End Class
End Namespace
