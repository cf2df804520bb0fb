Namespace Common
Public Class C_Import
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_import")
        With tbl
            .PrimaryKey("importno", ddTypes.aInteger)
            .Column("extprikey", ddTypes.aString).Length(100)
            .Column("prikey", ddTypes.aInteger)
            .Column("source", ddTypes.aString).Length(200)
            .Column("tbl", ddTypes.aString).Length(100)
            .Column("dbcontactdetail_no", ddTypes.aInteger).ForeignKey("dbcontactdetail")
            .Column("dbconversations_no", ddTypes.aInteger).ForeignKey("dbconversations")
            .Column("dbmaster_no", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("dbmasteraddress_no", ddTypes.aInteger).ForeignKey("dbmasteraddress")
            .Column("employees_no", ddTypes.aInteger).ForeignKey("employees")
            .Column("gldetail_no", ddTypes.aInteger).ForeignKey("gldetail")
            .Column("glaccount_no", ddTypes.aInteger).ForeignKey("glaccount")
            .Column("stgroup_no", ddTypes.aInteger).ForeignKey("stgroups")
            .Column("stmaster_no", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("crmaster_no", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("crmasteraddress_no", ddTypes.aInteger).ForeignKey("crmasteraddress")
            .Column("crcontactdetail_no", ddTypes.aInteger).ForeignKey("crcontactdetail")
            .Column("inv_invoice_no", ddTypes.aInteger).ForeignKey("inv_invoice")
            .Column("inv_invoice_detail_no", ddTypes.aInteger).ForeignKey("inv_invoice_detail")
            .Column("dbdetail_no", ddTypes.aInteger).ForeignKey("dbdetail")
            .Column("crdetail_no", ddTypes.aInteger).ForeignKey("crdetail")
            .Column("inv_recur_invoice_no", ddTypes.aInteger).ForeignKey("inv_recur_invoice")
            .Column("inv_recur_invoice_detail_no", ddTypes.aInteger).ForeignKey("inv_recur_invoice_detail")
            .Column("dbcrapplication_no", ddTypes.aInteger).ForeignKey("dbcrapplication")
            .Column("st_multiple_barcode_no", ddTypes.aInteger).ForeignKey("st_multiple_barcode")
        End With
        Return tbl
    End Function
End Class
End Namespace
