Namespace Common
Public Class C_Title
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_title")
        With tbl
            .PrimaryKey("titleno", ddTypes.aInteger)
            .Column("title", ddTypes.aString).Length(30)
        End With
        Return tbl
    End Function
End Class
End Namespace
