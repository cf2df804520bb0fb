Namespace GL
Public Class Glacctype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("glacctype")
        With tbl
            .PrimaryKey("acctype", ddTypes.aString).Length(255)
            .Column("accesskey", ddTypes.aString).Length(5)
            .Column("accountingtype", ddTypes.aString).Length(1)
            .Column("description", ddTypes.aString).Length(255)
            .Column("link", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("sorter", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
