Namespace Common
Public Class C_Sched_Label
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_sched_label")
        With tbl
            .PrimaryKey("labelno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("colour", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
