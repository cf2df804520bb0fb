Namespace Customer
Public Class Dbpayment
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbpayment")
        With tbl
            .PrimaryKey("paymentno", ddTypes.aInteger)
            .Column("amttendered", ddTypes.aDecimal).Precision(12, 2)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("bankbranchno", ddTypes.aString).Length(15)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("cashamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("cashupdate", ddTypes.aDate)
            .Column("cashupno", ddTypes.aInteger).ForeignKey("inv_cashup_main")
            .Column("cashupprinted", ddTypes.aBoolean)
            .Column("changegiven", ddTypes.aDecimal).Precision(12, 2)
            .Column("chequeamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("chequeno", ddTypes.aString).Length(20)
            .Column("creditcardamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("debitcardamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("directbankamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("directbankref", ddTypes.aString).Length(50)
            .Column("editdate", ddTypes.aDateTime)
            .Column("isdirectbank", ddTypes.aBoolean)
            .Column("loyaltyamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("onaccountamt", ddTypes.aDecimal).Precision(12, 2)
            .Column("otheramount", ddTypes.aDecimal).Precision(12, 2)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("serverno", ddTypes.aInteger)
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
            .Column("transactiondate", ddTypes.aDate)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("voucheramount", ddTypes.aDecimal).Precision(12, 2)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("description", ddTypes.aString).Length(255)
            .Column("directbank_bankglaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("settlement_discount_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("currencyno", ddTypes.aInteger).ForeignKey("c_currency")
            .Column("currency_roe_default", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_3rdparty_finance", ddTypes.aDecimal).Precision(12, 2)
            .Column("amount_3rdparty_finance_fee", ddTypes.aDecimal).Precision(12, 2)
            .Column("finance_3rdpartyno", ddTypes.aInteger).ForeignKey("inv_3rdparty_finance")
            .Column("unique_id", ddTypes.aString).Length(64)
            .Column("amount_cancellation_fee", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
