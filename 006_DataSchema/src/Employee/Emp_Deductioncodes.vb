Namespace Employee
Public Class Emp_Deductioncodes
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_deductioncodes")
        With tbl
            .PrimaryKey("deductioncodeno", ddTypes.aInteger)
            .Column("deductioncode", ddTypes.aString).Length(60)
            .Column("nota", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
