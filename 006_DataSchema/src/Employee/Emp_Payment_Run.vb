Namespace Employee
Public Class Emp_Payment_Run
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_payment_run")
        With tbl
            .PrimaryKey("paymentrunno", ddTypes.aInteger)
            .Column("fromdate", ddTypes.aDate)
            .Column("todate", ddTypes.aDate)
            .Column("paydate", ddTypes.aDate)
            .Column("ajno", ddTypes.aInteger).ForeignKey("gl_adjustmentjournal")
            .Column("payglaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("processed", ddTypes.aBoolean)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
