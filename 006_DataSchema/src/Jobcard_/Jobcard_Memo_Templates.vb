Namespace Jobcard_
Public Class Jobcard_Memo_Templates
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobcard_memo_templates")
        With tbl
            .PrimaryKey("jobcard_memo_templatesno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("memo", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
