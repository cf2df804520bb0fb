' Describes emp_garnisheepayments, keyed by garnisheeno. It records amount and balance with a
' balancedate, an enddate, acbref and courtref strings, a 255-length companyname and nota, empno,
' and branchno, serverno, useredit and editdate.
Namespace Employee
Public Class Emp_Garnisheepayments
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_garnisheepayments")
        With tbl
            .PrimaryKey("garnisheeno", ddTypes.aInteger)
            .Column("acbref", ddTypes.aString).Length(150)
            ' amount and balance share precision 11, scale 2, so each tops out at 999,999,999.99
            ' in SQL DECIMAL terms.
            .Column("amount", ddTypes.aDecimal).Precision(11, 2)
            .Column("balance", ddTypes.aDecimal).Precision(11, 2)
            .Column("balancedate", ddTypes.aDate)
            .Column("branchno", ddTypes.aInteger)
            .Column("companyname", ddTypes.aString).Length(255)
            .Column("courtref", ddTypes.aString).Length(80)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("enddate", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
