Namespace Supplier
Public Class Cr_Discount
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_discount")
        With tbl
            .PrimaryKey("crdiscountno", ddTypes.aInteger)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("description", ddTypes.aString).Length(50)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("discount_percentage", ddTypes.aDecimal).Precision(7, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
