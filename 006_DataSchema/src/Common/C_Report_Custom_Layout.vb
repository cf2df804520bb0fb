Namespace Common
Public Class C_Report_Custom_Layout
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_report_custom_layout")
        With tbl
            .PrimaryKey("customrptlayoutno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("report", ddTypes.aString).Length(255)
            .Column("bits", ddTypes.aByte)
        End With
        Return tbl
    End Function
End Class
End Namespace
