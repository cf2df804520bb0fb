Namespace Common
Public Class C_Town
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_town")
        With tbl
            .PrimaryKey("townno", ddTypes.aInteger)
            .Column("districtno", ddTypes.aInteger)
            .Column("phonecode", ddTypes.aString).Length(20)
            .Column("provinceno", ddTypes.aInteger).ForeignKey("c_province")
            .Column("town", ddTypes.aString).Length(255)
            .Column("zippo", ddTypes.aString).Length(255)
            .Column("zipstreet", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
