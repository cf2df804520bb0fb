Namespace Stock
Public Class Stock_Combination_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_combination_image")
        With tbl
            .PrimaryKey("stockcomboimageno", ddTypes.aInteger)
            .Column("stockcombinationno", ddTypes.aInteger).ForeignKey("stock_combination", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("stockimageno", ddTypes.aInteger).ForeignKey("stock_image")
        End With
        Return tbl
    End Function
End Class
End Namespace
