Namespace Stock
Public Class Stmaster_Custom_List1
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stmaster_custom_list1")
        With tbl
            .PrimaryKey("customlist1no", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
