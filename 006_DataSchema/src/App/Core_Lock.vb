Namespace App
Public Class Core_Lock
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_lock")
        With tbl
            .PrimaryKey("core_lockno", ddTypes.LongInteger)
            .Column("lockname", ddTypes.aString).Length(255)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("empcode", ddTypes.aString).Length(255)
            .Column("datum_locked", ddTypes.aDateTime)
            .Column("computerno", ddTypes.aInteger).ForeignKey("c_computerclients")
            .Column("computername", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
