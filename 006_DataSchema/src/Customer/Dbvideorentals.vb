' Builds the dbvideorentals schema with one row per rentalno. It has integer columns such as
' custno, stockno, invno, empno and branchno, dateout and datein as aDateTime values, and an
' 80-length nota.
Namespace Customer
Public Class Dbvideorentals
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbvideorentals")
        With tbl
            .PrimaryKey("rentalno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("custno", ddTypes.aInteger)
            .Column("datein", ddTypes.aDateTime)
            .Column("dateout", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger)
            .Column("invno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(80)
            ' returned is a string of length 1, so it holds a single character rather than a
            ' boolean.
            .Column("returned", ddTypes.aString).Length(1)
            .Column("serverno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
