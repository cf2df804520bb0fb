Namespace Customer
Public Class Dbgroupdifferentiation
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbgroupdifferentiation")
        With tbl
            .PrimaryKey("groupdifno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(100)
            .Column("parentno", ddTypes.aInteger).ForeignKey("dbgroupdifferentiation")
        End With
        Return tbl
    End Function
End Class
End Namespace
