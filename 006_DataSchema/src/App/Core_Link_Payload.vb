Namespace App
Public Class Core_Link_Payload
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_link_payload")
        With tbl
            .PrimaryKey("payloadno", ddTypes.aInteger)
            .Column("assocno", ddTypes.aInteger).ForeignKey("core_link_assoc")
            .Column("payload_sent", ddTypes.aText)
            .Column("payload_received", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
