Namespace Stock
Public Class Stbinlocations
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stbinlocations")
        With tbl
            .PrimaryKey("groupno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(100)
            .Column("parentno", ddTypes.aInteger).ForeignKey("stbinlocations")
            .Column("square_meter", ddTypes.aDecimal).Precision(18, 6)
        End With
        Return tbl
    End Function
End Class
End Namespace
