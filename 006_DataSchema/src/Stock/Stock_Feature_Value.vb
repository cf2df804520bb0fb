Namespace Stock
Public Class Stock_Feature_Value
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_feature_value")
        With tbl
            .PrimaryKey("valueno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("featureno", ddTypes.aInteger).ForeignKey("stock_feature", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("feature_value", ddTypes.aString).Length(512)
            .Column("orderer", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
