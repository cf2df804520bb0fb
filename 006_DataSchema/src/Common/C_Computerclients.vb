Namespace Common
Public Class C_Computerclients
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_computerclients")
        With tbl
            .PrimaryKey("machineno", ddTypes.aInteger)
            .Column("computername", ddTypes.aString).Length(80)
            .Column("unique_identifier", ddTypes.aString).Length(100)
            .Column("is_loggedin", ddTypes.aBoolean)
            .Column("loggon_time", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
