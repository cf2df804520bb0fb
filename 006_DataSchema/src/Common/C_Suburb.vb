Namespace Common
Public Class C_Suburb
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_suburb")
        With tbl
            .PrimaryKey("suburbno", ddTypes.aInteger)
            .Column("suburb", ddTypes.aString).Length(100)
            .Column("townno", ddTypes.aInteger).ForeignKey("c_town")
            .Column("zipbox", ddTypes.aString).Length(12)
            .Column("zipstreet", ddTypes.aString).Length(12)
        End With
        Return tbl
    End Function
End Class
End Namespace
