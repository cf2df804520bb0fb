Namespace Invoice
Public Class Inv_Rule_Check
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_rule_check")
        With tbl
            .PrimaryKey("rulecheckno", ddTypes.aInteger)
            .Column("ruleno", ddTypes.aInteger).ForeignKey("inv_rule", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("groupno", ddTypes.aInteger).ForeignKey("stgroups")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("quantity", ddTypes.aDecimal).Precision(18, 6)
            .Column("rule_type", ddTypes.aString).Length(100)
            .Column("rule_args", ddTypes.aString).Length(1000)
            .Column("is_subgroup", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
