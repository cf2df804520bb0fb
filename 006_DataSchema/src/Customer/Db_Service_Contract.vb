Namespace Customer
Public Class Db_Service_Contract
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_service_contract")
        With tbl
            .PrimaryKey("service_contractno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
