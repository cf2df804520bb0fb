Namespace Invoice
Public Class Inv_Type
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_type")
        With tbl
            .PrimaryKey("typeno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(150)
            .Column("typedescription", ddTypes.aString).Length(60)
        End With
        Return tbl
    End Function
End Class
End Namespace
