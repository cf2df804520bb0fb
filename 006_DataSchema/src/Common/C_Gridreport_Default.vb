Namespace Common
Public Class C_Gridreport_Default
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_gridreport_default")
        With tbl
            .PrimaryKey("gridreportdefaultno", ddTypes.aInteger)
            .Column("formname", ddTypes.aString).Length(300)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("secgroupno", ddTypes.aInteger).ForeignKey("c_security_group")
            .Column("reportno", ddTypes.aInteger).ForeignKey("c_reportstoprint")
        End With
        Return tbl
    End Function
End Class
End Namespace
