Namespace Common
Public Class C_Reportstoprint
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_reportstoprint")
        With tbl
            .PrimaryKey("reportno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("empno", ddTypes.aInteger)
            .Column("fieldstoshow", ddTypes.aString).Length(2000)
            .Column("reportcode", ddTypes.aString).Length(10)
            .Column("reporttype", ddTypes.aString).Length(20)
            .Column("tablefilter", ddTypes.aString).Length(1000)
            .Column("whendaily", ddTypes.aInteger)
            .Column("whenmonthly", ddTypes.aInteger)
            .Column("whenweekly", ddTypes.aInteger)
            .Column("whenyearly", ddTypes.aInteger)
            .Column("formname", ddTypes.aString).Length(300)
            .Column("column_props", ddTypes.aText)
            .Column("is_preset", ddTypes.aBoolean)
            .Column("preset_hash", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
