Namespace Common
Public Class C_Tax_System
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_tax_system")
        With tbl
            .PrimaryKey("taxsystemno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("name_short", ddTypes.aString).Length(255)
            .Column("name_long", ddTypes.aString).Length(255)
            .Column("inclusive", ddTypes.aBoolean)
            .Column("countryno", ddTypes.aInteger).ForeignKey("c_country")
            .Column("fixed", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
