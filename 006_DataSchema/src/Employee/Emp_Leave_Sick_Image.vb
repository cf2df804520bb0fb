Namespace Employee
Public Class Emp_Leave_Sick_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_leave_sick_image")
        With tbl
            .PrimaryKey("sickleaveimageno", ddTypes.aInteger)
            .Column("sickleaveno", ddTypes.aInteger).ForeignKey("emp_leave_sick", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
