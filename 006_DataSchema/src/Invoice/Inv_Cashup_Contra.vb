Namespace Invoice
Public Class Inv_Cashup_Contra
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_cashup_contra")
        With tbl
            .PrimaryKey("cashup_contra_no", ddTypes.aInteger)
            .Column("accountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("cashup_no", ddTypes.aInteger).ForeignKey("inv_cashup_main")
            .Column("description", ddTypes.aString).Length(50)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("vat_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("reference", ddTypes.aString).Length(40)
        End With
        Return tbl
    End Function
End Class
End Namespace
