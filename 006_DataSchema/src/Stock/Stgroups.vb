Namespace Stock
Public Class Stgroups
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stgroups")
        With tbl
            .PrimaryKey("groupno", ddTypes.aInteger)
            .Column("accountno_cos", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("accountno_sales", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("accountno_stock", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("accountno_stockadj", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("automaxdiscount", ddTypes.aBoolean)
            .Column("description", ddTypes.aString).Length(100)
            .Column("maksimum_markup", ddTypes.aDecimal).Precision(10, 4)
            .Column("maximum_line_discount", ddTypes.aDecimal).Precision(10, 4)
            .Column("minimum_markup", ddTypes.aDecimal).Precision(10, 4)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("parentno", ddTypes.aInteger).ForeignKey("stgroups")
            .Column("rmonths", ddTypes.aDecimal).Precision(8, 2)
            .Column("safety", ddTypes.aDecimal).Precision(5, 2)
            .Column("supplier_overhead_perc_default", ddTypes.aDecimal).Precision(12, 4)
            .Column("display_text", ddTypes.aString).Length(255)
            .Column("root_display_text", ddTypes.aString).Length(255)
            .Column("web_name", ddTypes.aString).Length(255)
            .Column("web_description", ddTypes.aText)
            .Column("web_meta_title", ddTypes.aString).Length(255)
            .Column("web_meta_description", ddTypes.aString).Length(255)
            .Column("web_meta_keywords", ddTypes.aString).Length(255)
            .Column("web_url", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
            .Column("is_jobcard_only", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
