Namespace Jobcard_
Public Class Jobdetails
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobdetails")
        With tbl
            .PrimaryKey("jobdetailno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("costprice", ddTypes.aDecimal).Precision(12, 2)
            .Column("description", ddTypes.aString).Length(255)
            .Column("discount_amt", ddTypes.aDecimal).Precision(12, 2)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 4)
            .Column("editdate", ddTypes.aDateTime)
            .Column("jobno", ddTypes.aInteger).ForeignKey("jobcard", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("linetotal_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("linetotal_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("quantity", ddTypes.aDecimal).Precision(18, 4)
            .Column("quantity_allocated", ddTypes.aDecimal).Precision(18, 4)
            .Column("serverno", ddTypes.aInteger)
            .Column("stock_unit", ddTypes.aInteger).ForeignKey("stock_unit_price")
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("unitprice_exc", ddTypes.aDecimal).Precision(12, 2)
            .Column("unitprice_inc", ddTypes.aDecimal).Precision(12, 2)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("vatamount", ddTypes.aDecimal).Precision(12, 2)
            .Column("vatno", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("is_grouper", ddTypes.aBoolean)
            .Column("group_heading", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
            .Column("description_long", ddTypes.aText)
            .Column("sending_warehouseno", ddTypes.aInteger).ForeignKey("stock_warehouse")
            .Column("customerequipmentno", ddTypes.aInteger).ForeignKey("db_serviceitems")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("lotno", ddTypes.aInteger).ForeignKey("stock_lot")
            .Column("is_return", ddTypes.aBoolean)
            .Column("inv_rule_actionno", ddTypes.aInteger).ForeignKey("inv_rule_action")
            .Column("is_tradein", ddTypes.aBoolean)
            .Column("added_by_empno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
