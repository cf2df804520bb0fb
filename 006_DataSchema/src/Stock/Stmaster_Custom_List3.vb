Namespace Stock
Public Class Stmaster_Custom_List3
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stmaster_custom_list3")
        With tbl
            .PrimaryKey("customlist3no", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
