Namespace Supplier
Public Class Cr_Recon
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_recon")
        With tbl
            .PrimaryKey("cr_reconno", ddTypes.aInteger)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("amount_payable", ddTypes.aDecimal).Precision(12, 2)
            .Column("statement_date", ddTypes.aDate)
            .Column("statement_date_print", ddTypes.aDate)
            .Column("statement_balance", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_paid", ddTypes.aBoolean)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("payment_date", ddTypes.aDate)
            .Column("date_created", ddTypes.aDateTime)
            .Column("target_payment_date", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
