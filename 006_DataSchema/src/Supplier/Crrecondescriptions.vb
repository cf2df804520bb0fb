Namespace Supplier
Public Class Crrecondescriptions
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("crrecondescriptions")
        With tbl
            .PrimaryKey("crrekonno", ddTypes.aInteger)
            .Column("recondesc", ddTypes.aString).Length(70)
            .Column("recongroup", ddTypes.aInteger).ForeignKey("crrecongroupdescriptions")
            .Column("is_plus", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
