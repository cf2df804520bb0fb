Namespace Quote
Public Class Quotetype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quotetype")
        With tbl
            .PrimaryKey("typeno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(150)
            .Column("typedescription", ddTypes.aString).Length(20)
        End With
        Return tbl
    End Function
End Class
End Namespace
