' Declares the dbbackorder table for the data dictionary: rows that tie a customer, stock item,
' employee and purchase number to an ordered quantity, with order dates and edit tracking.
Namespace Customer

Public Class Dbbackorder
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("dbbackorder")

        'Columns
        schema.PrimaryKey("backorderid", ddTypes.aInteger)
        ' No column calls ForeignKey, so custno, stockno and the other references are plain
        ' integers.
        schema.Column("branchno", ddTypes.aInteger)
        schema.Column("completed", ddTypes.aInteger)
        schema.Column("custno", ddTypes.aInteger)
        schema.Column("dateordered", ddTypes.aDate)
        schema.Column("datepromised", ddTypes.aInteger)
        schema.Column("editdate", ddTypes.aDateTime)
        schema.Column("empno", ddTypes.aInteger)
        schema.Column("nota", ddTypes.aString).Length(255)
        schema.Column("orderno", ddTypes.aString).Length(255)
        schema.Column("purchaseno", ddTypes.aInteger)
        ' Precision(13, 4) gives qty four decimal places for part quantities.
        schema.Column("qty", ddTypes.aDecimal).Precision(13, 4)
        schema.Column("serverno", ddTypes.aInteger)
        schema.Column("stdesc1", ddTypes.aString).Length(80)
        schema.Column("stockno", ddTypes.aInteger)
        schema.Column("useredit", ddTypes.aInteger)
    End Function
End Class
End Namespace
