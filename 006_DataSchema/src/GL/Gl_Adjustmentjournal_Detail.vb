Namespace GL
Public Class Gl_Adjustmentjournal_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_adjustmentjournal_detail")
        With tbl
            .PrimaryKey("ajbatchdetailno", ddTypes.aInteger)
            .Column("ajbatchno", ddTypes.aInteger).ForeignKey("gl_adjustmentjournal", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("credit", ddTypes.aDecimal).Precision(14, 2)
            .Column("debit", ddTypes.aDecimal).Precision(14, 2)
            .Column("description", ddTypes.aString).Length(60)
            .Column("glaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("gldate", ddTypes.aDate)
            .Column("note", ddTypes.aString).Length(60)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("seq", ddTypes.aInteger)
            .Column("vatamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
        End With
        Return tbl
    End Function
End Class
End Namespace
