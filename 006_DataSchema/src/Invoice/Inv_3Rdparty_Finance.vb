Namespace Invoice
Public Class Inv_3Rdparty_Finance
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_3rdparty_finance")
        With tbl
            .PrimaryKey("id", ddTypes.aInteger)
            .Column("finance_customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("deposit_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("fee_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("name", ddTypes.aString).Length(255)
            .Column("fee_glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("fee_taxno", ddTypes.aInteger).ForeignKey("c_vattable")
        End With
        Return tbl
    End Function
End Class
End Namespace
