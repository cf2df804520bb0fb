Namespace Invoice
Public Class Inv_Rule_Action
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_rule_action")
        With tbl
            .PrimaryKey("ruleactionno", ddTypes.aInteger)
            .Column("ruleno", ddTypes.aInteger).ForeignKey("inv_rule", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("add_stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("line_discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_description", ddTypes.aString).Length(255)
            .Column("total_discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("line_quantity", ddTypes.aDecimal).Precision(18, 6)
        End With
        Return tbl
    End Function
End Class
End Namespace
