Namespace Common
Public Class C_Security_Access_Extra
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_security_access_extra")
        With tbl
            .PrimaryKey("secextrano", ddTypes.aInteger)
            .Column("secaccessno", ddTypes.aInteger).ForeignKey("c_security_access", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("extrakey", ddTypes.aString).Length(255)
            .Column("granted", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
