Namespace Common
Public Class C_Sent_Email
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_sent_email")
        With tbl
            .PrimaryKey("sentemailno", ddTypes.aInteger)
            .Column("subject", ddTypes.aString).Length(255)
            .Column("to_adr", ddTypes.aString).Length(255)
            .Column("sent", ddTypes.aDateTime)
            .Column("storage", ddTypes.aByte)
        End With
        Return tbl
    End Function
End Class
End Namespace
