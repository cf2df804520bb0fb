' Declares the assetmaintenance table for the data dictionary: one row per maintenance entry,
' linked to a branch through c_branches, holding date, date-time, cost, text and reading columns.
Namespace Assets

Public Class Assetmaintenance
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("assetmaintenance")

        'Columns
        schema.PrimaryKey("assetmaintid", ddTypes.aInteger)
        schema.Column("branchno", ddTypes.aInteger).ForeignKey("c_branches", ForeignKey_Delete_Action.Normal, ForeignKey_Update_Action.Update)
        ' These date-only columns sit beside datetimecommited, which keeps the time part because
        ' it is an aDateTime column.
        schema.Column("datecommited", ddTypes.aDate)
        schema.Column("datemaint", ddTypes.aDate)
        schema.Column("datenextservice", ddTypes.aDate)
        schema.Column("datetimecommited", ddTypes.aDateTime)
        schema.Column("editdate", ddTypes.aDateTime)
        schema.Column("maintcost", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("maintdesc", ddTypes.aString).Length(80)
        schema.Column("maintperformedby", ddTypes.aString).Length(80)
        ' The reading columns use Precision(18, 2), which is wider than the (11, 2) used for
        ' maintcost.
        schema.Column("milessincelastsrvc", ddTypes.aDecimal).Precision(18, 2)
        schema.Column("nextservicereading", ddTypes.aDecimal).Precision(18, 2)
        schema.Column("serverno", ddTypes.aInteger)
        schema.Column("servicerecordid", ddTypes.aString).Length(20)
        schema.Column("useredit", ddTypes.aDateTime)
    End Function
End Class
End Namespace
