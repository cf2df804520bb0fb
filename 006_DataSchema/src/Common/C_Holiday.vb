Namespace Common
Public Class C_Holiday
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_holiday")
        With tbl
            .PrimaryKey("holidayno", ddTypes.aInteger)
            .Column("countryno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(50)
            .Column("holidaydate", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(80)
        End With
        Return tbl
    End Function
End Class
End Namespace
