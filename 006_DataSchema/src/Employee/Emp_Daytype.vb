' Builds emp_daytype: an integer key daytypeno, a 30-length daytypedescription and a 150-length
' nota, returned as a ddTable.
Namespace Employee
Public Class Emp_Daytype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_daytype")
        With tbl
            .PrimaryKey("daytypeno", ddTypes.aInteger)
            .Column("daytypedescription", ddTypes.aString).Length(30)
            .Column("nota", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
