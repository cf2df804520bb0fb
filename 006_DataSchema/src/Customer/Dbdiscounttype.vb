Namespace Customer
Public Class Dbdiscounttype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbdiscounttype")
        With tbl
            .PrimaryKey("discountno", ddTypes.aInteger)
            .Column("typediscount", ddTypes.aString).Length(100)
        End With
        Return tbl
    End Function
End Class
End Namespace
