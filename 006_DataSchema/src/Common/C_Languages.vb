Namespace Common
Public Class C_Languages
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_languages")
        With tbl
            .PrimaryKey("languageno", ddTypes.aInteger)
            .Column("culturecode", ddTypes.aString).Length(20)
            .Column("culturename", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
