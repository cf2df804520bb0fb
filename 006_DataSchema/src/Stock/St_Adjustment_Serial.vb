' Builds the data-dictionary schema for the st_adjustment_serial table, which stores serial
' strings linked to stock adjustment detail rows.
Namespace Stock
Public Class St_Adjustment_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_adjustment_serial")
        With tbl
            .PrimaryKey("sadjserialno", ddTypes.aInteger)
            ' Each serial row references one adjustment detail row, and nothing here makes that
            ' link unique, so one detail can have several serials.
            .Column("stadjdetailno", ddTypes.aInteger).ForeignKey("st_adjustment_detail")
            .Column("serial", ddTypes.aString).Length(100)
        End With
        Return tbl
    End Function
End Class
End Namespace
