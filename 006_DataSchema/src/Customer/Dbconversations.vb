Namespace Customer
Public Class Dbconversations
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbconversations")
        With tbl
            .PrimaryKey("conversationsno", ddTypes.aInteger)
            .Column("aboutno", ddTypes.aInteger).ForeignKey("dbconvabout")
            .Column("completed", ddTypes.aBoolean)
            .Column("is_followup", ddTypes.aBoolean)
            .Column("conversationdate", ddTypes.aDate)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("followupdate", ddTypes.aDate)
            .Column("nota", ddTypes.aText)
            .Column("typeno", ddTypes.aInteger).ForeignKey("dbconvtype")
            .Column("withwhom", ddTypes.aString).Length(50)
            .Column("pipeline_stage", ddTypes.aInteger).ForeignKey("dbsalespipeline")
            .Column("time_begin", ddTypes.aTime)
            .Column("time_end", ddTypes.aTime)
            .Column("duration_minutes", ddTypes.aInteger)
            .Column("contactno", ddTypes.aInteger).ForeignKey("dbcontactdetail")
        End With
        Return tbl
    End Function
End Class
End Namespace
