' Declares the assetcategory table for the data dictionary, with each category row linked to a
' branch in c_branches.
Namespace Assets

Public Class Assetcategory
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        ' Assigning to the function name sets the ddTable that schema() returns.
        schema = New ddTable("assetcategory")

        'Columns
        schema.PrimaryKey("assetcategoryid", ddTypes.aInteger)
        schema.Column("assetcategory", ddTypes.aString).Length(40)
        schema.Column("branchno", ddTypes.aInteger).ForeignKey("c_branches", ForeignKey_Delete_Action.Normal, ForeignKey_Update_Action.Update)
        schema.Column("serverno", ddTypes.aInteger)
    End Function
End Class
End Namespace
