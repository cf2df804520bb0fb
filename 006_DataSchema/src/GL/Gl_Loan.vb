Namespace GL
Public Class Gl_Loan
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_loan")
        With tbl
            .PrimaryKey("loanno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("begin_date", ddTypes.aDate)
            .Column("term_months", ddTypes.aInteger)
            .Column("interest_rate_pa", ddTypes.aDecimal).Precision(12, 2)
            .Column("loan_accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("interest_accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("payment_accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("fixedpayment", ddTypes.aDecimal).Precision(12, 2)
            .Column("fee_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("fee_accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("fee_vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("is_interest_only", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
