Namespace Common
Public Class C_Security_Object
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_security_object")
        With tbl
            .PrimaryKey("secobno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("is_form", ddTypes.aBoolean)
            .Column("is_object", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
