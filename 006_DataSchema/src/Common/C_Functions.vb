' Declares the c_functions table for the data dictionary, keyed by functionno, with text columns
' describing each entry.
Namespace Common

Public Class C_Functions
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("c_functions")

        'Columns
        schema.PrimaryKey("functionno", ddTypes.aInteger)
        schema.Column("description", ddTypes.aString).Length(255)
        schema.Column("funksies", ddTypes.aString).Length(255)
        schema.Column("keywords", ddTypes.aString).Length(255)
        schema.Column("moduleclass", ddTypes.aString).Length(100)
        ' procorfunc is capped at five characters; the other text columns allow 100 or 255.
        schema.Column("procorfunc", ddTypes.aString).Length(5)
    End Function
End Class
End Namespace
