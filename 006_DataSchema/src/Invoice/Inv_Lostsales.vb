Namespace Invoice
Public Class Inv_Lostsales
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_lostsales")
        With tbl
            .PrimaryKey("lostsalesno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("quantity", ddTypes.aDecimal).Precision(12, 2)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees", ForeignKey_Delete_Action.SetNull, ForeignKey_Update_Action.Update)
            .Column("estvalue", ddTypes.aDecimal).Precision(12, 2)
            .Column("datum", ddTypes.aDate)
            .Column("nota", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
