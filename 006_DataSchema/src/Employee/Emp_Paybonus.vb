' Describes emp_paybonus, keyed by bonusno. It has a decimal bonus at precision 11, scale 2,
' empno, integer jaar, maand, week and fortnightly columns, a 250-length nota, and branchno,
' serverno, useredit and editdate.
Namespace Employee
Public Class Emp_Paybonus
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_paybonus")
        With tbl
            .PrimaryKey("bonusno", ddTypes.aInteger)
            .Column("bonus", ddTypes.aDecimal).Precision(11, 2)
            .Column("branchno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            ' fortnightly, jaar, maand and week are plain integers; this schema sets no range on
            ' them, so values such as maand 13 are not stopped here.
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
