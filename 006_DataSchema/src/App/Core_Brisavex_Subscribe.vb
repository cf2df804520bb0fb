Namespace App
Public Class Core_Brisavex_Subscribe
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_brisavex_subscribe")
        With tbl
            .PrimaryKey("subno", ddTypes.aInteger)
            .Column("entityno", ddTypes.aInteger).ForeignKey("core_brisavex_entitytype")
            .Column("local_id", ddTypes.aInteger)
            .Column("remote_id", ddTypes.aString).Length(255)
            .Column("received_datetime", ddTypes.aDateTime)
            .Column("payload", ddTypes.aText)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("invoice_unique_id", ddTypes.aString).Length(64)
        End With
        Return tbl
    End Function
End Class
End Namespace
