Namespace Common
Public Class C_Businesstypes
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_businesstypes")
        With tbl
            .PrimaryKey("businesstypeno", ddTypes.aInteger)
            .Column("btpoints", ddTypes.aDecimal).Precision(11, 2)
            .Column("businesstype", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
