Namespace Employee
Public Class Emp_Itemsissued
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_itemsissued")
        With tbl
            .PrimaryKey("empitemissuedno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("dateissued", ddTypes.aDate)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("items", ddTypes.aString).Length(80)
            .Column("nota", ddTypes.aString).Length(250)
            .Column("returndate", ddTypes.aDate)
            .Column("serverno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aString).Length(60)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
