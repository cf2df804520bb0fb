Namespace Invoice
Public Class Inv_Rule
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_rule")
        With tbl
            .PrimaryKey("ruleno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("minimum_total", ddTypes.aDecimal).Precision(12, 2)
            .Column("invoicetype", ddTypes.aString).Length(255)
            .Column("priority", ddTypes.aInteger)
            .Column("weborder", ddTypes.aString).Length(20)
            .Column("requirement_operator", ddTypes.aString).Length(20)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("match_only_once", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
