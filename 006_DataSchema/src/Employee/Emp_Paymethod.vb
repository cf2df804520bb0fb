Namespace Employee
Public Class Emp_Paymethod
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_paymethod")
        With tbl
            .PrimaryKey("paymethodno", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(150)
            .Column("paymethod", ddTypes.aString).Length(30)
        End With
        Return tbl
    End Function
End Class
End Namespace
