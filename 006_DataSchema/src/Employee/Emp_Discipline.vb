' Builds emp_discipline, keyed by disciplineno. It has datediscipline and datereminder as dates,
' reason, explanation and result strings of up to 255 characters, a 50-length interviewer string,
' and integer empno, branchno, serverno and useredit. editdate alone is an aDateTime, so it is the
' only column that keeps a time of day.
Namespace Employee
Public Class Emp_Discipline
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_discipline")
        With tbl
            .PrimaryKey("disciplineno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("datediscipline", ddTypes.aDate)
            .Column("datereminder", ddTypes.aDate)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("explanation", ddTypes.aString).Length(255)
            .Column("interviewer", ddTypes.aString).Length(50)
            .Column("reason", ddTypes.aString).Length(255)
            .Column("result", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
