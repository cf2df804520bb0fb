Namespace Employee
Public Class Emp_Trainingqualification
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_trainingqualification")
        With tbl
            .PrimaryKey("qualificationno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(80)
            .Column("editdate", ddTypes.aDateTime)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("trainingref", ddTypes.aString).Length(50)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
