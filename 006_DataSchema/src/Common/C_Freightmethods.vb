Namespace Common
Public Class C_Freightmethods
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_freightmethods")
        With tbl
            .PrimaryKey("freightmethodsno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(50)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
