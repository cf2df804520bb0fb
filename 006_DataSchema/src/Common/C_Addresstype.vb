Namespace Common
Public Class C_Addresstype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_addresstype")
        With tbl
            .PrimaryKey("addresstypeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
