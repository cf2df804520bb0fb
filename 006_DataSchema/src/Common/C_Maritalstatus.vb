Namespace Common
Public Class C_Maritalstatus
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_maritalstatus")
        With tbl
            .PrimaryKey("maritalstatusno", ddTypes.aInteger)
            .Column("maritalstatus", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
