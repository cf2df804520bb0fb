' Builds the dbmarketing schema, keyed by marketingno. It has integer columns such as custno,
' empno, teamno, mtype1no and mtype2no, five date columns, four decimal columns, one boolean
' success column and a 255-length nota.
Namespace Customer
Public Class Dbmarketing
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbmarketing")
        With tbl
            .PrimaryKey("marketingno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("custno", ddTypes.aInteger)
            .Column("dateend", ddTypes.aDate)
            .Column("datefollowup", ddTypes.aDate)
            .Column("datestart", ddTypes.aDate)
            .Column("editdate", ddTypes.aDate)
            .Column("empno", ddTypes.aInteger)

            ' Here Precision is chained straight onto Column instead of going through a With
            ' block. The amount columns use precision 11, scale 2, which allows up to
            ' 999,999,999.99 in SQL DECIMAL terms.
            .Column("endamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("estclosingdate", ddTypes.aDate)
            .Column("estimateamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("leadratingno", ddTypes.aInteger)
            .Column("leadstatusno", ddTypes.aInteger)
            .Column("mtype1no", ddTypes.aInteger)
            .Column("mtype2no", ddTypes.aInteger)
            .Column("nota", ddTypes.aString).Length(255)
            ' At precision 5, scale 2, probability holds at most 999.99, the same limit as in
            ' dbforecastopportunities.
            .Column("probability", ddTypes.aDecimal).Precision(5, 2)
            .Column("serverno", ddTypes.aInteger)
            .Column("startamount", ddTypes.aDecimal).Precision(11, 2)
            .Column("success", ddTypes.aBoolean)
            .Column("teamno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
