Namespace Stock
Public Class Stmaster_Component
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stmaster_component")
        With tbl
            .PrimaryKey("stmaster_component_no", ddTypes.aInteger)
            .Column("component_stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("componentof_stockno", ddTypes.aInteger).ForeignKey("stmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
