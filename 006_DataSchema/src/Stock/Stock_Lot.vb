Namespace Stock
Public Class Stock_Lot
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_lot")
        With tbl
            .PrimaryKey("lotno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("supplierno", ddTypes.aInteger).ForeignKey("crmaster")
            .Column("lot_reference", ddTypes.aString).Length(255)
            .Column("expiry_date", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("active", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
