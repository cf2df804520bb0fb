Namespace Employee
Public Class Emp_Payslip_Fringebenefit
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_payslip_fringebenefit")
        With tbl
            .PrimaryKey("pkno", ddTypes.aInteger)
            .Column("payslipno", ddTypes.aInteger).ForeignKey("emp_payslip", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("taxcodeno", ddTypes.aInteger).ForeignKey("emp_taxincomecodes")
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("payment_glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("tag", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(255)
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
