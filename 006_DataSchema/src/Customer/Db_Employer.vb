Namespace Customer
Public Class Db_Employer
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_employer")
        With tbl
            .PrimaryKey("dbemployerno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("telno", ddTypes.aString).Length(255)
            .Column("email", ddTypes.aString).Length(255)
            .Column("employee_paydate", ddTypes.aDate)
            .Column("employee_payday", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
