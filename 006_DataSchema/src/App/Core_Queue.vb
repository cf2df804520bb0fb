Namespace App
Public Class Core_Queue
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_queue")
        With tbl
            .PrimaryKey("core_queueno", ddTypes.aInteger)
            .Column("queue_name", ddTypes.aString).Length(255)
            .Column("added_datetime", ddTypes.aDateTime)
            .Column("qkey", ddTypes.aString).Length(255)
            .Column("qvalue", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
