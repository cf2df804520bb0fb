Namespace Employee
Public Class Emp_Accidents
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_accidents")
        With tbl
            .PrimaryKey("accidentno", ddTypes.aInteger)
            .Column("accidentdate", ddTypes.aDate)
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("branchno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("policeno", ddTypes.aString).Length(100)
            .Column("registrationno", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
