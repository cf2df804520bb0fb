' Builds emp_paycommission, keyed by commno, with a decimal commission at precision 11, scale 2,
' empno, integer jaar, maand, week and fortnightly columns, and a 250-length nota.
Namespace Employee
Public Class Emp_Paycommission
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_paycommission")
        With tbl
            .PrimaryKey("commno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            ' Apart from the key and this amount column, the column list matches emp_paybonus
            ' column for column, so a change to the shared columns in one leaves the two out of
            ' step unless repeated.
            .Column("commission", ddTypes.aDecimal).Precision(11, 2)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("fortnightly", ddTypes.aInteger)
            .Column("jaar", ddTypes.aInteger)
            .Column("maand", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(250)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
            .Column("week", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
