' Builds dbmarketingtype2, keyed by mtype2no, with 255-length description and nota strings;
' dbmarketing has an integer mtype2no column of the same name.
Namespace Customer
Public Class Dbmarketingtype2
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbmarketingtype2")
        With tbl
            .PrimaryKey("mtype2no", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
