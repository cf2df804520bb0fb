Namespace Invoice
Public Class Inv_Till_Machine
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_till_machine")
        With tbl
            .PrimaryKey("tillmachineno", ddTypes.aInteger)
            .Column("tillno", ddTypes.aInteger).ForeignKey("inv_tillno")
            .Column("machineno", ddTypes.aInteger).ForeignKey("c_computerclients")
        End With
        Return tbl
    End Function
End Class
End Namespace
