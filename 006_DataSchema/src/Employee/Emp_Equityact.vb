' Describes emp_equityact, keyed by equityactno. Apart from the 60-length disableddesc and the
' editdate timestamp, every column is an integer, including citizen, disabled, equitygroupno,
' occupationalcat, occupationallevel and typeemployment.
Namespace Employee
Public Class Emp_Equityact
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_equityact")
        With tbl
            .PrimaryKey("equityactno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            ' citizen and disabled are integers rather than booleans, and this schema sets no
            ' range or meaning for their values.
            .Column("citizen", ddTypes.aInteger)
            .Column("disabled", ddTypes.aInteger)
            .Column("disableddesc", ddTypes.aString).Length(60)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("equitygroupno", ddTypes.aInteger)
            .Column("occupationalcat", ddTypes.aInteger)
            .Column("occupationallevel", ddTypes.aInteger)

            .Column("serverno", ddTypes.aInteger)
            .Column("typeemployment", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
