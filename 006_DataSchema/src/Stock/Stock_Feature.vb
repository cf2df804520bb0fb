Namespace Stock
Public Class Stock_Feature
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_feature")
        With tbl
            .PrimaryKey("stockfeatureno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("possiblevalues", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
