Namespace Jobcard_
Public Class Jobcard_Task_Type
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobcard_task_type")
        With tbl
            .PrimaryKey("jobcard_task_typeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
