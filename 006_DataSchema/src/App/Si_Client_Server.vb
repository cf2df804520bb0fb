Namespace App
Public Class Si_Client_Server
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("si_client_server")
        With tbl
            .PrimaryKey("serverid", ddTypes.aString).Length(255)
            .Column("companies", ddTypes.aInteger)
            .Column("computers", ddTypes.aInteger)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("date_license_issued", ddTypes.aDate)
            .Column("expiry", ddTypes.aDate)
            .Column("licensecode", ddTypes.aString).Length(255)
            .Column("modified", ddTypes.aDateTime)
            .Column("nota", ddTypes.aString).Length(2024)
            .Column("program_version_datetime", ddTypes.aDateTime)
            .Column("programvariant", ddTypes.aInteger)
            .Column("programvariantstr", ddTypes.aString).Length(255)
            .Column("suspended", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
