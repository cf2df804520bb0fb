' Declares the assetlocation table for the data dictionary, keyed by locationid, with a
' 40-character name and a branch link to c_branches.
Namespace Assets

Public Class Assetlocation
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("assetlocation")

        'Columns
        schema.PrimaryKey("locationid", ddTypes.aInteger)
        schema.Column("assetlocation", ddTypes.aString).Length(40)
        ' Uses the same branch foreign key actions as assetcategory and assetdepreciation.
        schema.Column("branchno", ddTypes.aInteger).ForeignKey("c_branches", ForeignKey_Delete_Action.Normal, ForeignKey_Update_Action.Update)
        schema.Column("serverno", ddTypes.aInteger)
    End Function
End Class
End Namespace
