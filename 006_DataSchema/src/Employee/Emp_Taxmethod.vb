Namespace Employee
Public Class Emp_Taxmethod
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_taxmethod")
        With tbl
            .PrimaryKey("taxmethodno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("percentage", ddTypes.aDecimal).Precision(12, 2)
            .Column("taxmethod", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
