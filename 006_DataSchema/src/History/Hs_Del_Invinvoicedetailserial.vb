Namespace History
''' <summary>
''' Copy of each inv_invoice_detail_serial row deleted, stamped with c_modified by a trigger.
''' </summary>
Public Class Hs_Del_Invinvoicedetailserial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("hs_del_invinvoicedetailserial")
        With tbl
            .PrimaryKey("invoicedetailserialno", ddTypes.aInteger)
            .Column("inv_invoice_detailno", ddTypes.aInteger)
            .Column("serialno", ddTypes.aString).Length(255)
            .Column("c_modified", ddTypes.aDateTime)
        End With
        Return tbl.Trigger(HsDel.Trigger(tbl, "inv_invoice_detail_serial"))
    End Function
End Class
End Namespace
