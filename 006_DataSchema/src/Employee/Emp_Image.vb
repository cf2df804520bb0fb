Namespace Employee
Public Class Emp_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_image")
        With tbl
            .PrimaryKey("empimageno", ddTypes.aInteger)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
