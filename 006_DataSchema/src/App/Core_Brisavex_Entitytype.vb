Namespace App
Public Class Core_Brisavex_Entitytype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_brisavex_entitytype")
        With tbl
            .PrimaryKey("entityno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
