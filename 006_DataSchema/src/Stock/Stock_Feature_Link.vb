Namespace Stock
Public Class Stock_Feature_Link
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_feature_link")
        With tbl
            .PrimaryKey("stockfeaturelinkno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("stockfeatureno", ddTypes.aInteger).ForeignKey("stock_feature", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("valueno", ddTypes.aInteger).ForeignKey("stock_feature_value")
            .Column("feature_value", ddTypes.aString).Length(512)
        End With
        Return tbl
    End Function
End Class
End Namespace
