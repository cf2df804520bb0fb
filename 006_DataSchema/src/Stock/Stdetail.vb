Namespace Stock
Public Class Stdetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stdetail")
        With tbl
            .PrimaryKey("detailno", ddTypes.aInteger)
            .Column("auditno", ddTypes.aInteger).ForeignKey("c_audit_trail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("costprice", ddTypes.aDecimal).Precision(18, 4)
            .Column("credit", ddTypes.aDecimal).Precision(18, 4)
            .Column("dbcrno", ddTypes.aInteger)
            .Column("debit", ddTypes.aDecimal).Precision(18, 4)
            .Column("description", ddTypes.aString).Length(150)
            .Column("docrefno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("exported", ddTypes.aBoolean)
            .Column("module", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("origsellingprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("qty", ddTypes.aDecimal).Precision(18, 4)
            .Column("reference", ddTypes.aString).Length(40)
            .Column("repno", ddTypes.aInteger).ForeignKey("employees")
            .Column("serverno", ddTypes.aInteger)
            .Column("stdate", ddTypes.aDate)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("suppinvno", ddTypes.aString).Length(255)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("unitprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("projectno", ddTypes.aInteger).ForeignKey("c_projects")
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("currencyno", ddTypes.aInteger).ForeignKey("c_currency")
            .Column("valuation_currency_roe", ddTypes.aDecimal).Precision(12, 2)
            .Column("is_consignment", ddTypes.aBoolean)
            .Trigger(StockWarehouseLevels.Procedure)
        End With
        Return tbl
    End Function
End Class
End Namespace
