Namespace Employee
Public Class Emp_Accidenttypes
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_accidenttypes")
        With tbl
            .PrimaryKey("accidenttypesno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
