' Builds gldepositodetail with depno as primary key, so it allows one row per depno, plus amount,
' custno, dbname and depnote.
Namespace GL
Public Class Gldepositodetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gldepositodetail")
        With tbl
            .PrimaryKey("depno", ddTypes.aInteger)
            .Column("amount", ddTypes.aDecimal).Precision(11, 2)
            ' branchno is a 10-length string here, while every other schema in this set declares
            ' branchno as an integer.
            .Column("branchno", ddTypes.aString).Length(10)
            .Column("custno", ddTypes.aInteger)
            .Column("dbname", ddTypes.aString).Length(60)
            .Column("depnote", ddTypes.aString).Length(150)
        End With
        Return tbl
End Function
End Class
End Namespace
