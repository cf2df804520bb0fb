Namespace App
Public Class Core_Seq_Start
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_seq_start")
        With tbl
            .PrimaryKey("tblname", ddTypes.aString).Length(255)
            .Column("next_value", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
