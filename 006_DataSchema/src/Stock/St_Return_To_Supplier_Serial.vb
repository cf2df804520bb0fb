Namespace Stock
Public Class St_Return_To_Supplier_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_return_to_supplier_serial")
        With tbl
            .PrimaryKey("rtsserialno", ddTypes.aInteger)
            .Column("rtsdetailno", ddTypes.aInteger).ForeignKey("st_return_to_supplier_detail")
            .Column("serial", ddTypes.aString).Length(100)
        End With
        Return tbl
    End Function
End Class
End Namespace
