Namespace Common
Public Class C_Audit_Trail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_audit_trail")
        With tbl
            .PrimaryKey("auditno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("status", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
