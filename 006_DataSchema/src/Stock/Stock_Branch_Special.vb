Namespace Stock
Public Class Stock_Branch_Special
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_branch_special")
        With tbl
            .PrimaryKey("brspecialno", ddTypes.aInteger)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("special_begin", ddTypes.aDate)
            .Column("special_end", ddTypes.aDate)
            .Column("special_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("special_inc", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
