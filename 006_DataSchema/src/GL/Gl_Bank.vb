Namespace GL
Public Class Gl_Bank
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("gl_bank")
        With tbl
            .PrimaryKey("bankno", ddTypes.aInteger)
            .Column("glaccountno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("name", ddTypes.aString).Length(255)
            .Column("accountnumber", ddTypes.aString).Length(255)
            .Column("matching", ddTypes.aString).Length(20)
            .Column("is_active", ddTypes.aBoolean)
            .Column("orderer", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
