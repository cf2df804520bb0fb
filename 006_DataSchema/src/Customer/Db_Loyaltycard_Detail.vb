Namespace Customer
Public Class Db_Loyaltycard_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_loyaltycard_detail")
        With tbl
            .PrimaryKey("loyaltycard_detailno", ddTypes.aInteger)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("datum", ddTypes.aDate)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("invoice_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("points", ddTypes.aDecimal).Precision(12, 2)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("repno", ddTypes.aInteger).ForeignKey("employees")
            .Column("edit_userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("edit_date", ddTypes.aDateTime)
            .Column("creditnoteno", ddTypes.aInteger).ForeignKey("inv_creditnote")
            .Column("nota", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
