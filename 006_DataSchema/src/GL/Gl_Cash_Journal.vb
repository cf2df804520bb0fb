Namespace GL
Public Class Gl_Cash_Journal
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_cash_journal")
        With tbl
            .PrimaryKey("journalno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("companyno", ddTypes.aInteger)
            .Column("completed", ddTypes.aBoolean)
            .Column("description", ddTypes.aString).Length(50)
            .Column("editdate", ddTypes.aDateTime)
            .Column("edituser", ddTypes.aInteger)
            .Column("glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("jtype", ddTypes.aString).Length(255)
            .Column("locationno", ddTypes.aInteger)
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
            .Column("is_approved", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
