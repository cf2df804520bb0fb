Namespace Common
Public Class C_Revenueoffice
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_revenueoffice")
        With tbl
            .PrimaryKey("revenueofficeno", ddTypes.aInteger)
            .Column("address", ddTypes.aString).Length(255)
            .Column("contacts", ddTypes.aString).Length(255)
            .Column("revenueoffice", ddTypes.aString).Length(100)
            .Column("telnumbers", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
