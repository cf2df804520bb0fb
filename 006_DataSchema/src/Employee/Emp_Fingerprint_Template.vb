Namespace Employee
Public Class Emp_Fingerprint_Template
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_fingerprint_template")
        With tbl
            .PrimaryKey("templateno", ddTypes.aInteger)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("fingerposition", ddTypes.aInteger)
            .Column("template_type", ddTypes.aString).Length(100)
            .Column("template_data", ddTypes.aString).Length(2000)
        End With
        Return tbl
    End Function
End Class
End Namespace
