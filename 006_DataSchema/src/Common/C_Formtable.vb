Namespace Common
Public Class C_Formtable
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_formtable")
        With tbl
            .PrimaryKey("formno", ddTypes.aInteger)
            .Column("formname", ddTypes.aString).Length(255)
            .Column("grouip", ddTypes.aString).Length(255)
            .Column("help_topic", ddTypes.aString).Length(255)
            .Column("note", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
