Namespace Common
Public Class C_Importantnumbers
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_importantnumbers")
        With tbl
            .PrimaryKey("i_no", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger).ForeignKey("c_branches")
            .Column("description", ddTypes.aString).Length(255)
            .Column("editdate", ddTypes.aDateTime)
            .Column("filename", ddTypes.aString).Length(255)
            .Column("onlymyself", ddTypes.aBoolean)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
