Namespace Jobcard_
Public Class Jobtarifs
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobtarifs")
        With tbl
            .PrimaryKey("tarifsno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
