Namespace Customer
Public Class Db_Srvce_Contract_Stockgroup
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_srvce_contract_stockgroup")
        With tbl
            .PrimaryKey("dbsrvcontractgrpno", ddTypes.aInteger)
            .Column("service_contractno", ddTypes.aInteger).ForeignKey("db_service_contract")
            .Column("stockgroupno", ddTypes.aInteger).ForeignKey("stgroups")
            .Column("peritem_included_amount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
