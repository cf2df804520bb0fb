Namespace GL
Public Class Gl_Eft_Batch
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_eft_batch")
        With tbl
            .PrimaryKey("eftbatchno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("action_date", ddTypes.aDate)
            .Column("reference_customer", ddTypes.aString).Length(255)
            .Column("bank_glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("is_completed", ddTypes.aBoolean)
            .Column("is_processed", ddTypes.aBoolean)
            .Column("auditno", ddTypes.aInteger)
            .Column("customerjournalno", ddTypes.aInteger).ForeignKey("db_journal")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
        End With
        Return tbl
    End Function
End Class
End Namespace
