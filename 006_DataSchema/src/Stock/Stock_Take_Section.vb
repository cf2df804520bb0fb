Namespace Stock
Public Class Stock_Take_Section
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_take_section")
        With tbl
            .PrimaryKey("sectionno", ddTypes.aInteger)
            .Column("takeno", ddTypes.aInteger).ForeignKey("stock_take", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("description", ddTypes.aString).Length(100)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
