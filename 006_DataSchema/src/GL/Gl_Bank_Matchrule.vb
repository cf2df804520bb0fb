Namespace GL
Public Class Gl_Bank_Matchrule
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_bank_matchrule")
        With tbl
            .PrimaryKey("ruleno", ddTypes.aInteger)
            .Column("match_description", ddTypes.aString).Length(255)
            .Column("match_bankno", ddTypes.aInteger).ForeignKey("gl_bank", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("description", ddTypes.aString).Length(255)
            .Column("reference", ddTypes.aString).Length(255)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("vattype", ddTypes.aInteger).ForeignKey("c_vattable")
        End With
        Return tbl
    End Function
End Class
End Namespace
