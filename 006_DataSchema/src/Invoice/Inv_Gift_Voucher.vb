Namespace Invoice
Public Class Inv_Gift_Voucher
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_gift_voucher")
        With tbl
            .Column("replication_autopk", ddTypes.LongInteger)
            .Column("replication_create_serverno", ddTypes.aSmallInt)
            .Column("replication_modify_serverno", ddTypes.aSmallInt)
            .Column("replication_modified", ddTypes.aDateTime)
            .PrimaryKey("giftvoucherno", ddTypes.LongInteger)
            .Column("voucherno", ddTypes.aString).Length(255)
            .Column("balance", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_promotional", ddTypes.aBoolean)
            .Column("expiry_date", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
