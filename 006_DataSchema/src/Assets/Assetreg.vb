' Declares the assetreg table for the data dictionary, with one row per registered asset. Each row
' holds identification strings, purchase and sale dates, valuation and depreciation amounts, and
' integer references such as category, location and supplier. No column here calls ForeignKey, so
' this definition places no constraint on those integer references.
Namespace Assets

Public Class Assetreg
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("assetreg")

        'Columns
        schema.PrimaryKey("assetid", ddTypes.aInteger)
        schema.Column("barcode", ddTypes.aString).Length(16)
        schema.Column("brancho", ddTypes.aInteger)
        schema.Column("category", ddTypes.aInteger)
        schema.Column("comment", ddTypes.aByte)
        ' Every decimal column except qty uses Precision(11, 2).
        schema.Column("contractprice", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("currentvalue", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("dateedit", ddTypes.aDateTime)
        schema.Column("datemaint", ddTypes.aDate)
        schema.Column("datepurchased", ddTypes.aDate)
        schema.Column("datesold", ddTypes.aDate)
        schema.Column("depacc", ddTypes.aInteger)
        schema.Column("depinitial", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("deprate", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("deptodate", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("depyears", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("description", ddTypes.aString).Length(60)
        schema.Column("grvno", ddTypes.aString).Length(30)
        schema.Column("location", ddTypes.aInteger)
        schema.Column("modelno", ddTypes.aString).Length(60)
        schema.Column("nota", ddTypes.aString).Length(200)
        schema.Column("pr", ddTypes.aDecimal).Precision(11, 2)
        ' qty keeps four decimals, so a fractional quantity such as 0.2500 is held exactly.
        schema.Column("qty", ddTypes.aDecimal).Precision(18, 4)
        schema.Column("serialno", ddTypes.aString).Length(60)
        schema.Column("serverno", ddTypes.aInteger)
        schema.Column("servicecontract", ddTypes.aInteger)
        schema.Column("supplier", ddTypes.aInteger)
        schema.Column("suppliermaint", ddTypes.aInteger)
        schema.Column("useredit", ddTypes.aInteger)
    End Function
End Class
End Namespace
