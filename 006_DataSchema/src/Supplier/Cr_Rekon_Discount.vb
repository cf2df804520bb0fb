Namespace Supplier
Public Class Cr_Rekon_Discount
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_rekon_discount")
        With tbl
            .PrimaryKey("rekondiscountno", ddTypes.aInteger)
            .Column("crdiscountno", ddTypes.aInteger).ForeignKey("cr_discount")
            .Column("cr_reconno", ddTypes.aInteger).ForeignKey("cr_recon")
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("supplierjrnlno", ddTypes.aInteger).ForeignKey("cr_journal")
            .Column("description", ddTypes.aString).Length(50)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("discount_percentage", ddTypes.aDecimal).Precision(7, 2)
            .Column("discount_amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
