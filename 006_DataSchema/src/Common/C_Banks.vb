Namespace Common
Public Class C_Banks
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_banks")
        With tbl
            .PrimaryKey("bankno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(80)
            .Column("nota", ddTypes.aString).Length(300)
        End With
        Return tbl
    End Function
End Class
End Namespace
