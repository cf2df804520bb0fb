Namespace Common
Public Class C_Projects
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_projects")
        With tbl
            .PrimaryKey("projectno", ddTypes.aInteger)
            .Column("budget_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("budget_days", ddTypes.aInteger)
            .Column("categoryno", ddTypes.aInteger)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("datebegin", ddTypes.aDate)
            .Column("dateend", ddTypes.aDate)
            .Column("description", ddTypes.aString).Length(255)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("priorityno", ddTypes.aInteger)
            .Column("project_name", ddTypes.aString).Length(150)
            .Column("projectstatusno", ddTypes.aInteger)
            .Column("serviceno", ddTypes.aInteger)
            .Column("servicesdate", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
