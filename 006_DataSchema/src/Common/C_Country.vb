Namespace Common
Public Class C_Country
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_country")
        With tbl
            .PrimaryKey("countryno", ddTypes.aInteger)
            .Column("countryname", ddTypes.aString).Length(255)
            .Column("isocode2", ddTypes.aString).Length(255)
            .Column("isocode3", ddTypes.aString).Length(255)
            .Column("phonecode", ddTypes.aString).Length(10)
            .Column("uncode", ddTypes.aString).Length(255)
            .Column("currencyno", ddTypes.aInteger).ForeignKey("c_currency")
        End With
        Return tbl
    End Function
End Class
End Namespace
