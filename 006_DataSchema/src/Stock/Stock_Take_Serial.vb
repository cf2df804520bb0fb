Namespace Stock
Public Class Stock_Take_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_take_serial")
        With tbl
            .PrimaryKey("takeserialno", ddTypes.aInteger)
            .Column("takedetailno", ddTypes.aInteger).ForeignKey("stock_take_detail")
            .Column("serial", ddTypes.aString).Length(100)
        End With
        Return tbl
    End Function
End Class
End Namespace
