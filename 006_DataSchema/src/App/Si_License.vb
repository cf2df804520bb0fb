Namespace App
Public Class Si_License
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("si_license")
        With tbl
            .PrimaryKey("licenseno", ddTypes.aInteger)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("licensekey", ddTypes.aString).Length(255)
            .Column("licensefile", ddTypes.aText)
            .Column("computercount", ddTypes.aInteger)
            .Column("companycount", ddTypes.aInteger)
            .Column("editionstr", ddTypes.aString).Length(255)
            .Column("expirydate", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(1024)
            .Column("is_active", ddTypes.aBoolean)
            .Column("date_license_issued", ddTypes.aDate)
            .Column("serveruid", ddTypes.aString).Length(255)
            .Column("revoked", ddTypes.aBoolean)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
