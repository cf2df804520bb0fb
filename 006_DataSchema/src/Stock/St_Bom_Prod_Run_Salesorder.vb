Namespace Stock
Public Class St_Bom_Prod_Run_Salesorder
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_bom_prod_run_salesorder")
        With tbl
            .PrimaryKey("prodrunsalesorderno", ddTypes.aInteger)
            .Column("prodrunno", ddTypes.aInteger).ForeignKey("st_bom_production_run")
            .Column("salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order")
        End With
        Return tbl
    End Function
End Class
End Namespace
