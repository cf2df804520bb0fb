Namespace Common
Public Class C_Unionname
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_unionname")
        With tbl
            .PrimaryKey("unionno", ddTypes.aInteger)
            .Column("bankaccno", ddTypes.aString).Length(100)
            .Column("bankbranchno", ddTypes.aInteger)
            .Column("bankno", ddTypes.aInteger)
            .Column("banktypeno", ddTypes.aInteger)
            .Column("contacts", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("telnumbers", ddTypes.aString).Length(255)
            .Column("unionname", ddTypes.aString).Length(200)
        End With
        Return tbl
    End Function
End Class
End Namespace
