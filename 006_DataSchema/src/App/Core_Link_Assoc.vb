Namespace App
Public Class Core_Link_Assoc
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_link_assoc")
        With tbl
            .PrimaryKey("assocno", ddTypes.aInteger)
            .Column("entitytypeno", ddTypes.aInteger).ForeignKey("core_link_entitytype")
            .Column("local_id", ddTypes.aInteger)
            .Column("local_ref", ddTypes.aString).Length(255)
            .Column("remote_id", ddTypes.aString).Length(255)
            .Column("remote_ref", ddTypes.aString).Length(255)
            .Column("received_datetime", ddTypes.aDateTime)
            .Column("sent_datetime", ddTypes.aDateTime)
            .Column("sent_payload_hash", ddTypes.aString).Length(255)
            .Column("local_stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("local_salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order")
            .Column("local_invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("local_creditnote", ddTypes.aInteger).ForeignKey("inv_creditnote")
            .Column("local_dbpaymentno", ddTypes.aInteger).ForeignKey("dbpayment")
        End With
        Return tbl
    End Function
End Class
End Namespace
