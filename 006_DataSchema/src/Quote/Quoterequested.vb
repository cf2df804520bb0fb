Namespace Quote
Public Class Quoterequested
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quoterequested")
        With tbl
            .PrimaryKey("requestedno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(150)
            .Column("requestdescription", ddTypes.aString).Length(60)
        End With
        Return tbl
    End Function
End Class
End Namespace
