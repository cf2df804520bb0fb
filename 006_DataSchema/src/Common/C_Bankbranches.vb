Namespace Common
Public Class C_Bankbranches
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_bankbranches")
        With tbl
            .PrimaryKey("bankbranchno", ddTypes.aInteger)
            .Column("bankno", ddTypes.aInteger).ForeignKey("c_banks")
            .Column("branchcode", ddTypes.aString).Length(12)
            .Column("branchname", ddTypes.aString).Length(60)
            .Column("contacts", ddTypes.aString).Length(255)
            .Column("swiftcode", ddTypes.aString).Length(20)
            .Column("telnumbers", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
