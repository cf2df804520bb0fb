Namespace Quote
Public Class Quotehowwon
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quotehowwon")
        With tbl
            .PrimaryKey("howno", ddTypes.aInteger)
            .Column("howdescription", ddTypes.aString).Length(60)
            .Column("nota", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
