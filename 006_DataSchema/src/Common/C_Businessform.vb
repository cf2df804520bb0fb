Namespace Common
Public Class C_Businessform
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_businessform")
        With tbl
            .PrimaryKey("businessformno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(60)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("points", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
