Namespace App
Public Class Core_Event_Log
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_event_log")
        With tbl
            .PrimaryKey("log_id", ddTypes.aInteger)
            .Column("sub_id", ddTypes.aInteger).ForeignKey("core_event_subscriber")
            .Column("pk", ddTypes.aInteger)
            .Column("work_update", ddTypes.aDate)
            .Column("table_action", ddTypes.aString).Length(2)
        End With
        Return tbl
    End Function
End Class
End Namespace
