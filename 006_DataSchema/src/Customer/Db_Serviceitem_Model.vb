Namespace Customer
Public Class Db_Serviceitem_Model
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_model")
        With tbl
            .PrimaryKey("db_serviceitem_modelno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("makeno", ddTypes.aInteger).ForeignKey("db_serviceitem_make")
        End With
        Return tbl
    End Function
End Class
End Namespace
