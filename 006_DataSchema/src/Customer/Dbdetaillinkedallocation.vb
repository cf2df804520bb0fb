Namespace Customer
Public Class Dbdetaillinkedallocation
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbdetaillinkedallocation")
        With tbl
            .PrimaryKey("allocationno", ddTypes.aInteger)
            .Column("debit_detailno", ddTypes.aInteger).ForeignKey("dbdetail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("credit_detailno", ddTypes.aInteger).ForeignKey("dbdetail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("reason", ddTypes.aString).Length(255)
            .Column("allocation_debit", ddTypes.aDecimal).Precision(11, 2)
            .Column("allocation_credit", ddTypes.aDecimal).Precision(11, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
