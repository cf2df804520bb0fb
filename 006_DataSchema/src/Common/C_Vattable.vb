Namespace Common
Public Class C_Vattable
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_vattable")
        With tbl
            .PrimaryKey("vatno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("fixed", ddTypes.aBoolean)
            .Column("identification", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aText)
            .Column("ouaccessno", ddTypes.aInteger)
            .Column("rate", ddTypes.aDecimal).Precision(8, 4)
            .Column("rate_per", ddTypes.aDecimal).Precision(8, 4)
            .Column("vatkode", ddTypes.aString).Length(3)
            .Column("taxsystemno", ddTypes.aInteger).ForeignKey("c_tax_system")
            .Column("is_levy", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
