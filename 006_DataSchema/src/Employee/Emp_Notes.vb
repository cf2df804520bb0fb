' Builds emp_notes, keyed by empnoteno, with a datum date, a 50-length bywhom, an 80-length nota,
' empno and the branchno, serverno, useredit and editdate columns. datum is aDate while editdate
' is aDateTime, so only editdate keeps a time.
Namespace Employee
Public Class Emp_Notes
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_notes")
        With tbl
            .PrimaryKey("empnoteno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("bywhom", ddTypes.aString).Length(50)
            .Column("datum", ddTypes.aDate)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(80)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
