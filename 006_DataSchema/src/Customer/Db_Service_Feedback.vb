Namespace Customer
Public Class Db_Service_Feedback
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_service_feedback")
        With tbl
            .PrimaryKey("servicefeedbackno", ddTypes.aInteger)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("memo", ddTypes.aText)
            .Column("datum", ddTypes.aDate)
            .Column("followupdate", ddTypes.aDate)
            .Column("resolved", ddTypes.aBoolean)
            .Column("feedback_complete", ddTypes.aBoolean)
            .Column("criteria1", ddTypes.aSmallInt)
            .Column("criteria2", ddTypes.aSmallInt)
            .Column("criteria3", ddTypes.aSmallInt)
            .Column("criteria4", ddTypes.aSmallInt)
            .Column("criteria5", ddTypes.aSmallInt)
        End With
        Return tbl
    End Function
End Class
End Namespace
