Namespace Customer
Public Class Db_Serviceitem_Condition
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_condition")
        With tbl
            .PrimaryKey("db_serviceitem_conditionno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
