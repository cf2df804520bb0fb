' Describes emp_payments with one row per payno. Its decimal columns are salary, overtime, bonus,
' commission, transport, gross, lbs, medical, pension, sdl, uif, uife, deductions, taxableincome,
' nett and costtocompany. Next to them are integer dag, maand, jaar, week, fortnightly and
' complete, a lastday date, a 150-length nota, empno, and branchno, serverno, useredit and
' editdate.
Namespace Employee
Public Class Emp_Payments
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_payments")
        With tbl
            .PrimaryKey("payno", ddTypes.aInteger)
            ' Every amount here uses precision 14, scale 2, wider than the 11, 2 used by
            ' emp_paybonus and emp_paycommission; that allows up to 999,999,999,999.99 in SQL
            ' DECIMAL terms.
            .Column("bonus", ddTypes.aDecimal).Precision(14, 2)
            .Column("branchno", ddTypes.aInteger)
            .Column("commission", ddTypes.aDecimal).Precision(14, 2)
            ' complete is an integer rather than a boolean, and this schema does not fix which
            ' values it takes.
            .Column("complete", ddTypes.aInteger)
            .Column("costtocompany", ddTypes.aDecimal).Precision(14, 2)
            ' dag, maand, jaar, week and fortnightly are separate integer columns beside the
            ' lastday date, and nothing in the schema keeps them consistent with each other.
            .Column("dag", ddTypes.aInteger)
            .Column("deductions", ddTypes.aDecimal).Precision(14, 2)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("fortnightly", ddTypes.aInteger)
            .Column("gross", ddTypes.aDecimal).Precision(14, 2)
            .Column("jaar", ddTypes.aInteger)
            .Column("lastday", ddTypes.aDate)
            .Column("lbs", ddTypes.aDecimal).Precision(14, 2)
            .Column("maand", ddTypes.aInteger)
            .Column("medical", ddTypes.aDecimal).Precision(14, 2)
            .Column("nett", ddTypes.aDecimal).Precision(14, 2)
            .Column("nota", ddTypes.aString).Length(150)
            .Column("overtime", ddTypes.aDecimal).Precision(14, 2)
            .Column("pension", ddTypes.aDecimal).Precision(14, 2)
            .Column("salary", ddTypes.aDecimal).Precision(14, 2)
            .Column("sdl", ddTypes.aDecimal).Precision(14, 2)
            .Column("serverno", ddTypes.aInteger)
            .Column("taxableincome", ddTypes.aDecimal).Precision(14, 2)
            .Column("transport", ddTypes.aDecimal).Precision(14, 2)
            .Column("uif", ddTypes.aDecimal).Precision(14, 2)
            .Column("uife", ddTypes.aDecimal).Precision(14, 2)
            .Column("useredit", ddTypes.aInteger)
            .Column("week", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
