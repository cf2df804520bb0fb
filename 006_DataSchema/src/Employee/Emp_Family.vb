' Builds emp_family, keyed by familyno. It has a 60-length name, integer relation and
' empfamilyrelno, empno, and the branchno, serverno, useredit and editdate columns common to most
' emp_ schemas.
Namespace Employee
Public Class Emp_Family
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_family")
        With tbl
            .PrimaryKey("familyno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            ' cellno and homeno are 60-length strings, unlike most columns ending in no in these
            ' schemas, which are integers.
            .Column("cellno", ddTypes.aString).Length(60)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empfamilyrelno", ddTypes.aInteger)
            .Column("empno", ddTypes.aInteger)
            .Column("homeno", ddTypes.aString).Length(60)
            .Column("name", ddTypes.aString).Length(60)
            .Column("relation", ddTypes.aInteger)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
