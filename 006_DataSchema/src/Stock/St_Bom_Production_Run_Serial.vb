Namespace Stock
Public Class St_Bom_Production_Run_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bom_production_run_serial")
        With tbl
            .PrimaryKey("prodrunserno", ddTypes.aInteger)
            .Column("prodrunno", ddTypes.aInteger).ForeignKey("st_bom_production_run", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("serial_number", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
