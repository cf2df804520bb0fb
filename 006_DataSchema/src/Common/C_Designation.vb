Namespace Common
Public Class C_Designation
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_designation")
        With tbl
            .PrimaryKey("designationno", ddTypes.aInteger)
            .Column("designation", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
