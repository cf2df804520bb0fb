Namespace GL
Public Class Gl_Vat_Deferred
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_vat_deferred")
        With tbl
            .PrimaryKey("vatdeferno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("note", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
