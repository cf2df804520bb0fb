Namespace App
Public Class Core_Intrange
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_intrange")
        With tbl
            .PrimaryKey("number", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
