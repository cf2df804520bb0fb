Namespace GL
Public Class Gl_Vatrekon
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_vatrekon")
        With tbl
            .PrimaryKey("vatrekonno", ddTypes.aInteger)
            .Column("addpenalty", ddTypes.aDecimal).Precision(12, 2)
            .Column("editdate", ddTypes.aDateTime)
            .Column("fromdate", ddTypes.aDate)
            .Column("inputother", ddTypes.aDecimal).Precision(12, 2)
            .Column("interest", ddTypes.aDecimal).Precision(12, 2)
            .Column("lesscredit", ddTypes.aDecimal).Precision(12, 2)
            .Column("outputother", ddTypes.aDecimal).Precision(12, 2)
            .Column("todate", ddTypes.aDate)
            .Column("useredit", ddTypes.aInteger)
            .Column("stdraterc", ddTypes.aDecimal).Precision(12, 2)
            .Column("stdratevat", ddTypes.aDecimal).Precision(12, 2)
            .Column("stdratecaprc", ddTypes.aDecimal).Precision(12, 2)
            .Column("stdratecapvat", ddTypes.aDecimal).Precision(12, 2)
            .Column("outputadj", ddTypes.aDecimal).Precision(12, 2)
            .Column("outputadjvat", ddTypes.aDecimal).Precision(12, 2)
            .Column("outputexceeding", ddTypes.aDecimal).Precision(12, 2)
            .Column("outputnotexceeding", ddTypes.aDecimal).Precision(12, 2)
            .Column("baddebt", ddTypes.aDecimal).Precision(12, 2)
            .Column("inputgoods", ddTypes.aDecimal).Precision(12, 2)
            .Column("inputadj", ddTypes.aDecimal).Precision(12, 2)
            .Column("inputcap", ddTypes.aDecimal).Precision(12, 2)
            .Column("zerorate", ddTypes.aDecimal).Precision(12, 2)
            .Column("zerorateexportedgoods", ddTypes.aDecimal).Precision(12, 2)
            .Column("exempt", ddTypes.aDecimal).Precision(12, 2)
            .Column("credit", ddTypes.aDecimal).Precision(12, 2)
            .Column("penalty", ddTypes.aDecimal).Precision(12, 2)
            .Column("lastauditno", ddTypes.aInteger).ForeignKey("c_audit_trail")
            .Column("last_createdate", ddTypes.aDateTime)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
        End With
        Return tbl
    End Function
End Class
End Namespace
