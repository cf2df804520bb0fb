Namespace Common
Public Class C_Postbook
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_postbook")
        With tbl
            .PrimaryKey("postno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("dateposted", ddTypes.aDate)
            .Column("delverymethodno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("expectedarrivaltime", ddTypes.aDateTime)
            .Column("postto", ddTypes.aString).Length(100)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
            .Column("waybillno", ddTypes.aString).Length(100)
            .Column("what", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
