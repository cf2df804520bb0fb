' Describes emp_deductions, keyed by empdeductno. It has datestart, dateend and deductiondate
' dates, an integer deductiontype, decimal deductions and taxpercentage, a 250-length nota, empno,
' and the branchno, serverno, useredit and editdate columns that most emp_ schemas carry.
Namespace Employee
Public Class Emp_Deductions
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_deductions")
        With tbl
            .PrimaryKey("empdeductno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("dateend", ddTypes.aDate)
            .Column("datestart", ddTypes.aDate)
            .Column("deductiondate", ddTypes.aDate)
            .Column("deductions", ddTypes.aDecimal).Precision(11, 2)
            .Column("deductiontype", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(250)
            .Column("serverno", ddTypes.aInteger)
            ' taxpercentage uses the same precision 11, scale 2 as the deductions amount, so a
            ' rate of 12.5 is stored as 12.50.
            .Column("taxpercentage", ddTypes.aDecimal).Precision(11, 2)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
