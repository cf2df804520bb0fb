Namespace App
Public Class Core_Prestashop_Site
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_prestashop_site")
        With tbl
            .PrimaryKey("siteno", ddTypes.aInteger)
            .Column("url", ddTypes.aString).Length(255)
            .Column("webservice_apikey", ddTypes.aString).Length(255)
            .Column("do_export", ddTypes.aBoolean)
            .Column("do_import", ddTypes.aBoolean)
            .Column("pricelevel", ddTypes.aInteger)
            .Column("pricelist", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
