Namespace Customer
Public Class Dbcontactdetail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbcontactdetail")
        With tbl
            .PrimaryKey("contactno", ddTypes.aInteger)
            .Column("accounts", ddTypes.aBoolean)
            .Column("allowcalls", ddTypes.aBoolean)
            .Column("allowemail", ddTypes.aBoolean)
            .Column("cellno", ddTypes.aString).Length(255)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("designation", ddTypes.aInteger)
            .Column("emailaddress", ddTypes.aString).Length(255)
            .Column("jobfunction", ddTypes.aInteger).ForeignKey("c_jobfunction")
            .Column("name", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("photo", ddTypes.aByte)
            .Column("signature", ddTypes.aByte)
            .Column("title", ddTypes.aInteger).ForeignKey("c_title")
            .Column("typeno", ddTypes.aInteger).ForeignKey("dbcontactjobdesc")
            .Column("jobdescriptionno", ddTypes.aInteger).ForeignKey("dbcontactjobdesc")
            .Column("skype_id", ddTypes.aString).Length(100)
            .Column("receive_quote", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
