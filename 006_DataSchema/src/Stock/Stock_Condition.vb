Namespace Stock
Public Class Stock_Condition
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_condition")
        With tbl
            .PrimaryKey("stockconditionno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("code", ddTypes.aString).Length(20)
        End With
        Return tbl
    End Function
End Class
End Namespace
