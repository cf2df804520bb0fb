Namespace Invoice
Public Class Inv_Rule_Req
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_rule_req")
        With tbl
            .PrimaryKey("rulereqno", ddTypes.aInteger)
            .Column("ruleno", ddTypes.aInteger).ForeignKey("inv_rule", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("groupno", ddTypes.aInteger).ForeignKey("stgroups")
            .Column("is_subgroup", ddTypes.aBoolean)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
        End With
        Return tbl
    End Function
End Class
End Namespace
