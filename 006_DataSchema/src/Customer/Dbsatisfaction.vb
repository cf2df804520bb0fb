Namespace Customer
Public Class Dbsatisfaction
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbsatisfaction")
        With tbl
            .PrimaryKey("satisfactionno", ddTypes.aInteger)
            .Column("compno", ddTypes.aInteger)
            .Column("custno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(100)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("point", ddTypes.aDecimal).Precision(5, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
