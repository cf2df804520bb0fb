Namespace Common
Public Class C_Security_Log
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_security_log")
        With tbl
            .PrimaryKey("seclogno", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("secobno", ddTypes.aInteger).ForeignKey("c_security_object")
            .Column("userno", ddTypes.aInteger).ForeignKey("employees")
            .Column("is_override", ddTypes.aBoolean)
            .Column("authorizedbyuserno", ddTypes.aInteger).ForeignKey("employees")
            .Column("docrefno", ddTypes.aInteger)
            .Column("unique_id", ddTypes.aString).Length(64)
            .Column("secextrano", ddTypes.aInteger).ForeignKey("c_security_access_extra")
        End With
        Return tbl
    End Function
End Class
End Namespace
