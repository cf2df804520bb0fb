' Declares the c_database_info table for the data dictionary: an integer prikey and an integer
' dbversion column.
Namespace Common

Public Class C_Database_Info
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("c_database_info")

        'Columns
        schema.PrimaryKey("prikey", ddTypes.aInteger)
        schema.Column("dbversion", ddTypes.aInteger)
    End Function
End Class
End Namespace
