Namespace Employee
Public Class Emp_Disciplinary
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_disciplinary")
        With tbl
            .PrimaryKey("disciplinaryno", ddTypes.aInteger)
            .Column("disciplinaryaction", ddTypes.aString).Length(80)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
