Namespace Employee
Public Class Emp_Normal_Fringebenefit
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_normal_fringebenefit")
        With tbl
            .PrimaryKey("pkno", ddTypes.aInteger)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("taxcodeno", ddTypes.aInteger).ForeignKey("emp_taxincomecodes")
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("payment_glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("description", ddTypes.aString).Length(255)
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
