' Declares the assetdepreciation table for the data dictionary: branch-linked entries, each with a
' two-decimal depyears value and a 60-character description.
Namespace Assets

Public Class Assetdepreciation
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("assetdepreciation")

        'Columns
        schema.PrimaryKey("id", ddTypes.aInteger)
        schema.Column("branchno", ddTypes.aInteger).ForeignKey("c_branches", ForeignKey_Delete_Action.Normal, ForeignKey_Update_Action.Update)
        ' Precision(11, 2) keeps two decimals, so a fractional value such as 2.5 can be stored.
        schema.Column("depyears", ddTypes.aDecimal).Precision(11, 2)
        schema.Column("description", ddTypes.aString).Length(60)
        schema.Column("serverno", ddTypes.aInteger)
    End Function
End Class
End Namespace
