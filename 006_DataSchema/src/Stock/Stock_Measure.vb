Namespace Stock
Public Class Stock_Measure
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_measure")
        With tbl
            .PrimaryKey("measureno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
