Namespace Stock
Public Class Stmaster_Similar
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stmaster_similar")
        With tbl
            .PrimaryKey("stmaster_similar_no", ddTypes.aInteger)
            .Column("main_stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("similar_stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
