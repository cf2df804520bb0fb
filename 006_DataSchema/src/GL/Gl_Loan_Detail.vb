Namespace GL
Public Class Gl_Loan_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_loan_detail")
        With tbl
            .PrimaryKey("loandetailno", ddTypes.aInteger)
            .Column("loanno", ddTypes.aInteger).ForeignKey("gl_loan", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("datum", ddTypes.aDate)
            .Column("description", ddTypes.aString).Length(255)
            .Column("edit_user", ddTypes.aInteger).ForeignKey("employees")
            .Column("edit_datetime", ddTypes.aDateTime)
            .Column("interest_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("payment_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("principal_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("fee_amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
