Namespace Stock
Public Class Stock_Take_Sectiondetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_take_sectiondetail")
        With tbl
            .PrimaryKey("sectiondetailno", ddTypes.aInteger)
            .Column("counted", ddTypes.aDecimal).Precision(12, 4)
            .Column("sectionno", ddTypes.aInteger).ForeignKey("stock_take_section", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("takedetailno", ddTypes.aInteger).ForeignKey("stock_take_detail")
        End With
        Return tbl
    End Function
End Class
End Namespace
