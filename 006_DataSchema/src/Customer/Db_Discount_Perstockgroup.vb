Namespace Customer
Public Class Db_Discount_Perstockgroup
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_discount_perstockgroup")
        With tbl
            .PrimaryKey("stgroupdiscno", ddTypes.aInteger)
            .Column("discount_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("stockgroupno", ddTypes.aInteger).ForeignKey("stgroups")
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
        End With
        Return tbl
    End Function
End Class
End Namespace
