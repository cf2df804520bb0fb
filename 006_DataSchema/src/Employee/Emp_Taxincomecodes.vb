Namespace Employee
Public Class Emp_Taxincomecodes
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_taxincomecodes")
        With tbl
            .PrimaryKey("taxincomecodeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("explanation", ddTypes.aText)
            .Column("sarsincomecodeno", ddTypes.aString).Length(8)
            .Column("taxpercentage", ddTypes.aDecimal).Precision(8, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
