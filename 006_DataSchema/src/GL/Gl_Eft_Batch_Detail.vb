Namespace GL
Public Class Gl_Eft_Batch_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_eft_batch_detail")
        With tbl
            .PrimaryKey("eftbatchdetailno", ddTypes.aInteger)
            .Column("eftbatchno", ddTypes.aInteger).ForeignKey("gl_eft_batch", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
