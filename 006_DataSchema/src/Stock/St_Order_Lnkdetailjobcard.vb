Namespace Stock
Public Class St_Order_Lnkdetailjobcard
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_order_lnkdetailjobcard")
        With tbl
            .PrimaryKey("joborderlinkno", ddTypes.aInteger)
            .Column("orderdetailno", ddTypes.aInteger).ForeignKey("st_order_detail")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("jobdetailno", ddTypes.aInteger).ForeignKey("jobdetails")
        End With
        Return tbl
    End Function
End Class
End Namespace
