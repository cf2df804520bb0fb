Namespace Common
Public Class C_Reports_Customized
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_reports_customized")
        With tbl
            .PrimaryKey("rkey", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(50)
            .Column("owner", ddTypes.aString).Length(20)
            .Column("report", ddTypes.aByte)
        End With
        Return tbl
    End Function
End Class
End Namespace
