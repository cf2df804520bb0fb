Namespace Supplier
Public Class Cr_Supplierstatement_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_supplierstatement_detail")
        With tbl
            .PrimaryKey("detailno", ddTypes.aInteger)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("cr_reconno", ddTypes.aInteger).ForeignKey("cr_recon")
            .Column("reference", ddTypes.aString).Length(255)
            .Column("debit", ddTypes.aDecimal).Precision(11, 2)
            .Column("credit", ddTypes.aDecimal).Precision(11, 2)
            .Column("allocationnote", ddTypes.aString).Length(60)
            .Column("datum", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
