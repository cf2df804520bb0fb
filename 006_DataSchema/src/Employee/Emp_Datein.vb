' Describes emp_datein, keyed by datein_no. It pairs datein and dateout date-time columns with a
' 60-length formname and integer branchno, serverno and useredit.
Namespace Employee
Public Class Emp_Datein
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_datein")
        With tbl
            .PrimaryKey("datein_no", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("datein", ddTypes.aDateTime)
            .Column("dateout", ddTypes.aDateTime)
            .Column("formname", ddTypes.aString).Length(60)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
