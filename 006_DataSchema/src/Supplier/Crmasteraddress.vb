Namespace Supplier
Public Class Crmasteraddress
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("crmasteraddress")
        With tbl
            .PrimaryKey("addressno", ddTypes.aInteger)
            .Column("add1", ddTypes.aString).Length(200)
            .Column("add2", ddTypes.aString).Length(150)
            .Column("add3", ddTypes.aString).Length(150)
            .Column("addresstypeno", ddTypes.aInteger).ForeignKey("c_addresstype")
            .Column("boxno", ddTypes.aString).Length(20)
            .Column("branchno", ddTypes.aInteger)
            .Column("building", ddTypes.aString).Length(255)
            .Column("buildingnumber", ddTypes.aString).Length(15)
            .Column("city", ddTypes.aInteger).ForeignKey("c_town")
            .Column("countryno", ddTypes.aInteger).ForeignKey("c_country")
            .Column("creditorno", ddTypes.aInteger).ForeignKey("crmaster", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("erfno", ddTypes.aString).Length(16)
            .Column("gpslat", ddTypes.aString).Length(16)
            .Column("gpslong", ddTypes.aString).Length(16)
            .Column("provinceno", ddTypes.aInteger).ForeignKey("c_province")
            .Column("serverno", ddTypes.aInteger)
            .Column("subburb", ddTypes.aInteger).ForeignKey("c_suburb")
            .Column("zipcode", ddTypes.aString).Length(12)
            .Column("zipstreet", ddTypes.aString).Length(12)
        End With
        Return tbl
    End Function
End Class
End Namespace
