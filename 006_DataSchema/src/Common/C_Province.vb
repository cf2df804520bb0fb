Namespace Common
Public Class C_Province
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_province")
        With tbl
            .PrimaryKey("provinceno", ddTypes.aInteger)
            .Column("countryno", ddTypes.aInteger).ForeignKey("c_country")
            .Column("province", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
