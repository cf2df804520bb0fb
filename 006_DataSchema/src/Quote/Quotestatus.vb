Namespace Quote
Public Class Quotestatus
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quotestatus")
        With tbl
            .PrimaryKey("statusno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(150)
            .Column("statusdescription", ddTypes.aString).Length(60)
        End With
        Return tbl
    End Function
End Class
End Namespace
