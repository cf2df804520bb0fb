Namespace Customer
Public Class Db_Price_Contract_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_price_contract_detail")
        With tbl
            .PrimaryKey("dbpricecontractdetailno", ddTypes.aInteger)
            .Column("pricecontractno", ddTypes.aInteger).ForeignKey("db_price_contract", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("unitno", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitprice_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("unitprice_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
