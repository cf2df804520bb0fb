Namespace Customer
Public Class Db_Serviceitem_Make
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_make")
        With tbl
            .PrimaryKey("db_serviceitem_makeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
