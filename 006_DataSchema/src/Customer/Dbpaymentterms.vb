Namespace Customer
Public Class Dbpaymentterms
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbpaymentterms")
        With tbl
            .PrimaryKey("paymenttermsno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("earlypayment_discount_perc", ddTypes.aDecimal).Precision(7, 2)
            .Column("name", ddTypes.aString).Length(255)
            .Column("paidwithindays", ddTypes.aDecimal).Precision(7, 2)
            .Column("terms", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
