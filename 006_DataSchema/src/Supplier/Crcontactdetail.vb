Namespace Supplier
Public Class Crcontactdetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("crcontactdetail")
        With tbl
            .PrimaryKey("contactno", ddTypes.aInteger)
            .Column("allowemail", ddTypes.aBoolean)
            .Column("branchno", ddTypes.aInteger)
            .Column("cellno", ddTypes.aString).Length(255)
            .Column("creditorno", ddTypes.aInteger)
            .Column("designation", ddTypes.aInteger)
            .Column("emailaddress", ddTypes.aString).Length(255)
            .Column("funksies", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("photo", ddTypes.aByte)
            .Column("serverno", ddTypes.aInteger)
            .Column("statusno", ddTypes.aInteger)
            .Column("title", ddTypes.aInteger)
            .Column("typeno", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
