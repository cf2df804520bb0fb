Namespace Employee
Public Class Emp_Pay_Frequency
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_pay_frequency")
        With tbl
            .PrimaryKey("pay_frequencyno", ddTypes.aInteger)
            .Column("frequency", ddTypes.aString).Length(30)
            .Column("nota", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
