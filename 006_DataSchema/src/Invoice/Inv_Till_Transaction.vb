Namespace Invoice
Public Class Inv_Till_Transaction
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_till_transaction")
        With tbl
            .PrimaryKey("tilltransno", ddTypes.aInteger)
            .Column("amount_cash", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_cheque", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_creditcard", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_debitcard", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_directbank", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_voucher", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_other", ddTypes.aDecimal).Precision(12, 2)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("cashupno", ddTypes.aInteger).ForeignKey("inv_cashup_main")
            .Column("chequeno", ddTypes.aString).Length(50)
            .Column("creditnoteno", ddTypes.aInteger).ForeignKey("inv_creditnote")
            .Column("dbpaymentno", ddTypes.aInteger).ForeignKey("dbpayment")
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
            .Column("total", ddTypes.aDecimal).Precision(12, 2)
            .Column("transaction_date", ddTypes.aDate)
            .Column("edit_datetime", ddTypes.aDateTime)
            .Column("edit_userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("bankbranchcode", ddTypes.aString).Length(255)
            .Column("customer_name", ddTypes.aString).Length(255)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("amount_payout", ddTypes.aDecimal).Precision(12, 2)
            .Column("note", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
