Namespace GL
Public Class Gl_Adjustmentjournal
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_adjustmentjournal")
        With tbl
            .PrimaryKey("ajno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("companyno", ddTypes.aInteger)
            .Column("completed", ddTypes.aBoolean)
            .Column("description", ddTypes.aString).Length(50)
            .Column("editdate", ddTypes.aDateTime)
            .Column("edituser", ddTypes.aInteger).ForeignKey("employees")
            .Column("locationno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("reversed", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
