Namespace Invoice
Public Class Inv_Till_Employee
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_till_employee")
        With tbl
            .PrimaryKey("tillempno", ddTypes.aInteger)
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
