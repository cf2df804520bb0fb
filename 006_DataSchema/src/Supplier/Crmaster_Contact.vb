Namespace Supplier
Public Class Crmaster_Contact
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("crmaster_contact")
        With tbl
            .PrimaryKey("contactno", ddTypes.aInteger)
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("name", ddTypes.aString).Length(255)
            .Column("cellno", ddTypes.aString).Length(255)
            .Column("emailaddress", ddTypes.aString).Length(255)
            .Column("designationno", ddTypes.aInteger).ForeignKey("c_designation")
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
