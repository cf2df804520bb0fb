Namespace Common
Public Class C_Formtable_Setting
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_formtable_setting")
        With tbl
            .PrimaryKey("formno", ddTypes.aInteger)
            .Column("note", ddTypes.aString).Length(255)
            .Column("schedule", ddTypes.aString).Length(10)
            .Column("checked", ddTypes.aBoolean)
            .Column("checked_dt", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
