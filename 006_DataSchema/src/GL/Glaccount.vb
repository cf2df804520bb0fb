Namespace GL
Public Class Glaccount
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("glaccount")
        With tbl
            .PrimaryKey("accountno", ddTypes.aInteger)
            .Column("acctype", ddTypes.aString).Length(25).ForeignKey("glacctype")
            .Column("allowpost", ddTypes.aBoolean)
            .Column("c_path", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(255)
            .Column("locked", ddTypes.aBoolean)
            .Column("parentaccno", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("reconcilable", ddTypes.aBoolean)
            .Column("sorter", ddTypes.aInteger)
            .Column("vatdefault", ddTypes.aInteger).ForeignKey("c_vattable")
            .Column("accountcode", ddTypes.aString).Length(255)
            .Column("restrict_to_securitygroupno", ddTypes.aInteger).ForeignKey("c_security_group")
        End With
        Return tbl
    End Function
End Class
End Namespace
