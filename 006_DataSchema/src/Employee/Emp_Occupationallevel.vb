Namespace Employee
Public Class Emp_Occupationallevel
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_occupationallevel")
        With tbl
            .PrimaryKey("levelno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("occupationallevel", ddTypes.aString).Length(80)
            .Column("points", ddTypes.aDecimal).Precision(11, 2)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
