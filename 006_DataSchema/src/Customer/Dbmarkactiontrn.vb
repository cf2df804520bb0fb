' Describes dbmarkactiontrn with one row per trnno. It has integer columns actionno, branchno,
' custno, resultno and useredit, three date columns (datum, editdate and followupdate) and a
' 255-length nota, all returned from schema().
Namespace Customer
Public Class Dbmarkactiontrn
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbmarkactiontrn")
        With tbl
            .PrimaryKey("trnno", ddTypes.aInteger)
            .Column("actionno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("custno", ddTypes.aInteger)
            .Column("datum", ddTypes.aDate)
            .Column("editdate", ddTypes.aDate)
            .Column("followupdate", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("resultno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
