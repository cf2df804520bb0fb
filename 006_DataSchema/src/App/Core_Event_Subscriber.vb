Namespace App
Public Class Core_Event_Subscriber
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_event_subscriber")
        With tbl
            .PrimaryKey("sub_id", ddTypes.aInteger)
            .Column("target_table", ddTypes.aString).Length(100)
            .Column("tag", ddTypes.aString).Length(20)
        End With
        Return tbl
    End Function
End Class
End Namespace
