Namespace Customer
Public Class Db_Price_Contract
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_price_contract")
        With tbl
            .PrimaryKey("pricecontractno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("brisavex_export", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
