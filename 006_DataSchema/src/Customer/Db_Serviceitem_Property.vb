Namespace Customer
Public Class Db_Serviceitem_Property
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_property")
        With tbl
            .PrimaryKey("db_serviceitem_propertyno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("proptype", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
