Namespace Stock
Public Class Stock_Category
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_category")
        With tbl
            .PrimaryKey("stock_category_no", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("groupno", ddTypes.aInteger).ForeignKey("stgroups")
        End With
        Return tbl
    End Function
End Class
End Namespace
