Namespace Invoice
Public Class Inv_Gift_Voucher_Transaction
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_gift_voucher_transaction")
        With tbl
            .Column("replication_autopk", ddTypes.LongInteger)
            .Column("replication_create_serverno", ddTypes.aSmallInt)
            .Column("replication_modify_serverno", ddTypes.aSmallInt)
            .Column("replication_modified", ddTypes.aDateTime)
            .PrimaryKey("giftvouchertransno", ddTypes.LongInteger)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("creditnoteno", ddTypes.aInteger).ForeignKey("inv_creditnote")
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("giftvoucherno", ddTypes.LongInteger).ForeignKey("inv_gift_voucher", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
