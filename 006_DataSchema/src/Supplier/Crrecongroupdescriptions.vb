Namespace Supplier
Public Class Crrecongroupdescriptions
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("crrecongroupdescriptions")
        With tbl
            .PrimaryKey("recongroup", ddTypes.aInteger)
            .Column("recongroupdesc", ddTypes.aString).Length(80)
        End With
        Return tbl
    End Function
End Class
End Namespace
