Namespace Employee
Public Class Emp_Medicalfund
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_medicalfund")
        With tbl
            .PrimaryKey("medicalfundno", ddTypes.aInteger)
            .Column("contacts", ddTypes.aString).Length(255)
            .Column("medicalfund", ddTypes.aString).Length(150)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("percentage", ddTypes.aDecimal).Precision(12, 2)
            .Column("telnumbers", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
