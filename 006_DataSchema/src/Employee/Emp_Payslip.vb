Namespace Employee
Public Class Emp_Payslip
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_payslip")
        With tbl
            .PrimaryKey("payslipno", ddTypes.aInteger)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("paymentrunno", ddTypes.aInteger).ForeignKey("emp_payment_run")
            .Column("netpay", ddTypes.aDecimal).Precision(12, 2)
            .Column("fromdate", ddTypes.aDate)
            .Column("todate", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("custom_str1", ddTypes.aString).Length(255)
            .Column("custom_str2", ddTypes.aString).Length(255)
            .Column("custom_str3", ddTypes.aString).Length(255)
            .Column("custom_int1", ddTypes.aInteger)
            .Column("custom_int2", ddTypes.aInteger)
            .Column("custom_int3", ddTypes.aInteger)
            .Column("custom_int4", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
