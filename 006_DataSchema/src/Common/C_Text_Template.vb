Namespace Common
Public Class C_Text_Template
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_text_template")
        With tbl
            .PrimaryKey("texttemplateno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("tag", ddTypes.aString).Length(255)
            .Column("template", ddTypes.aText)
            .Column("subject", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
