Namespace Common
Public Class C_Security_Access
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_security_access")
        With tbl
            .PrimaryKey("secaccessno", ddTypes.aInteger)
            .Column("secobno", ddTypes.aInteger).ForeignKey("c_security_object")
            .Column("secgroupno", ddTypes.aInteger).ForeignKey("c_security_group")
            .Column("can_view", ddTypes.aBoolean)
            .Column("can_create", ddTypes.aBoolean)
            .Column("can_delete", ddTypes.aBoolean)
            .Column("can_edit", ddTypes.aBoolean)
            .Column("can_view_own", ddTypes.aBoolean)
            .Column("edit_restricted", ddTypes.aBoolean)
            .Column("can_view_restricted", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
