Namespace Quote
Public Class Quoteadvert
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quoteadvert")
        With tbl
            .PrimaryKey("advertno", ddTypes.aInteger)
            .Column("advertdescription", ddTypes.aString).Length(60)
            .Column("nota", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
