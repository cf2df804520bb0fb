Namespace Common
Public Class C_Bankaccountype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_bankaccountype")
        With tbl
            .PrimaryKey("banktypeno", ddTypes.aInteger)
            .Column("banktypedesc", ddTypes.aString).Length(80)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("serverno", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
