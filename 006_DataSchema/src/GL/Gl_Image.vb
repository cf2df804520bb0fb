Namespace GL
Public Class Gl_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_image")
        With tbl
            .PrimaryKey("glimageno", ddTypes.aInteger)
            .Column("ajno", ddTypes.aInteger).ForeignKey("gl_adjustmentjournal")
            .Column("cjno", ddTypes.aInteger).ForeignKey("gl_cash_journal")
            .Column("bankdetailno", ddTypes.aInteger).ForeignKey("gl_bank_detail")
            .Column("banktransno", ddTypes.aInteger).ForeignKey("gl_bank_transaction")
            .Column("auditno", ddTypes.aInteger)
            .Column("gldetailno", ddTypes.aInteger).ForeignKey("gldetail")
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
