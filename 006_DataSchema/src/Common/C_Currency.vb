Namespace Common
Public Class C_Currency
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_currency")
        With tbl
            .PrimaryKey("currencyno", ddTypes.aInteger)
            .Column("decimalplaces", ddTypes.aInteger)
            .Column("decimalseparator", ddTypes.aString).Length(1)
            .Column("glaccno", ddTypes.aInteger)
            .Column("homecurrencyno", ddTypes.aInteger)
            .Column("symbol_", ddTypes.aString).Length(6)
            .Column("thousandseperator", ddTypes.aString).Length(1)
            .Column("description", ddTypes.aString).Length(255)
            .Column("iso_currency_code", ddTypes.aString).Length(3)
            .Column("base_roe", ddTypes.aDecimal).Precision(12, 2)
            .Column("base_roe_inverse", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_active", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
