Namespace GL
Public Class Gl_Sales_Cos_Link
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_sales_cos_link")
        With tbl
            .PrimaryKey("linkno", ddTypes.aInteger)
            .Column("cosaccount", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("groupingdescription", ddTypes.aString).Length(150)
            .Column("salesaccount", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("sorter", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
