' Describes the dbgroupref table: an integer primary key id, plus description and nota strings
' capped at 255 characters each.
Namespace Customer
Public Class Dbgroupref
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbgroupref")
        With tbl
            .PrimaryKey("id", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
