Namespace Common
Public Class C_Creditcardname
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_creditcardname")
        With tbl
            .PrimaryKey("creditcardno", ddTypes.aInteger)
            .Column("cardname", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
