Namespace Quote
Public Class Qu_Sales_Order_Status2
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("qu_sales_order_status2")
        With tbl
            .PrimaryKey("status2no", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(200)
            .Column("can_complete", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
