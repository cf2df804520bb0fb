' Builds the dbmarkaction schema, keyed by integer actionno, with a 150-length description and
' integer columns actiontypeno, folowupdays, groupdifno and nextactionno, and returns it as a
' ddTable.
Namespace Customer
Public Class Dbmarkaction
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbmarkaction")
        With tbl
            .PrimaryKey("actionno", ddTypes.aInteger)
            .Column("actiontypeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
            .Column("folowupdays", ddTypes.aInteger)
            .Column("groupdifno", ddTypes.aInteger)
            .Column("nextactionno", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
