Namespace Supplier
Public Class Cr_Journal
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_journal")
        With tbl
            .PrimaryKey("crjrnlno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("companyno", ddTypes.aInteger)
            .Column("completed", ddTypes.aBoolean)
            .Column("description", ddTypes.aString).Length(50)
            .Column("editdate", ddTypes.aDateTime)
            .Column("edituser", ddTypes.aInteger).ForeignKey("employees")
            .Column("jtype", ddTypes.aString).Length(1)
            .Column("locationno", ddTypes.aInteger)
            .Column("reversed", ddTypes.aBoolean)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
        End With
        Return tbl
    End Function
End Class
End Namespace
