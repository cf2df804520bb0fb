Namespace Stock
Public Class St_Bom_Prod_Run_Com_Serialno
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bom_prod_run_com_serialno")
        With tbl
            .PrimaryKey("prodruncomserno", ddTypes.aInteger)
            .Column("prodruncomponentno", ddTypes.aInteger).ForeignKey("st_bom_production_run_component")
            .Column("serial_number", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
