Namespace Customer
Public Class Db_Loyaltycard_Type
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_loyaltycard_type")
        With tbl
            .PrimaryKey("loyaltycard_typeno", ddTypes.aInteger)
            .Column("cardname", ddTypes.aString).Length(255)
            .Column("description", ddTypes.aString).Length(255)
            .Column("earn_percentage", ddTypes.aDecimal).Precision(16, 4)
            .Column("earn_min_amount", ddTypes.aDecimal).Precision(12, 2)
            .Column("points_redeemable_level", ddTypes.aInteger)
            .Column("points_per_rand", ddTypes.aDecimal).Precision(12, 2)
            .Column("front_image_watermark", ddTypes.aByte)
            .Column("custom_layoutno", ddTypes.aInteger).ForeignKey("c_report_custom_layout")
            .Column("threshold_invoicecount", ddTypes.aInteger)
            .Column("welcome_email_subject", ddTypes.aString).Length(255)
            .Column("welcome_email_body_html", ddTypes.aText)
            .Column("welcome_email_body_text", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
