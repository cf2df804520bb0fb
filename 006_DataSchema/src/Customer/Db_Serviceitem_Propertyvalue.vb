Namespace Customer
Public Class Db_Serviceitem_Propertyvalue
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_propertyvalue")
        With tbl
            .PrimaryKey("db_serviceitem_propertyvalueno", ddTypes.aInteger)
            .Column("propertyno", ddTypes.aInteger).ForeignKey("db_serviceitem_property", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("serviceitemno", ddTypes.aInteger).ForeignKey("db_serviceitems")
            .Column("propvalue", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
