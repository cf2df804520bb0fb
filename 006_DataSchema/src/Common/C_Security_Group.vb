Namespace Common
Public Class C_Security_Group
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_security_group")
        With tbl
            .PrimaryKey("secgroupno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("is_allow_by_default", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
