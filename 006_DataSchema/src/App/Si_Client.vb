Namespace App
Public Class Si_Client
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("si_client")
        With tbl
            .PrimaryKey("customerno", ddTypes.aInteger)
            .Column("clientid", ddTypes.aString).Length(255)
            .Column("fecount", ddTypes.aInteger)
            .Column("is_suspended", ddTypes.aBoolean)
            .Column("program_version_datetime", ddTypes.aDateTime)
            .Column("servercount", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
