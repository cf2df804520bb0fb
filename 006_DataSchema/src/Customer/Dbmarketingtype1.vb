' Describes dbmarketingtype1, keyed by mtype1no, with 255-length description and nota strings and
' an integer parentno column that dbmarketingtype2 does not have.
Namespace Customer
Public Class Dbmarketingtype1
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbmarketingtype1")
        With tbl
            .PrimaryKey("mtype1no", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("parentno", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
