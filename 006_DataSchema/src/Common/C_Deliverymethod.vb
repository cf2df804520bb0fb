Namespace Common
Public Class C_Deliverymethod
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_deliverymethod")
        With tbl
            .PrimaryKey("deliverymethodno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
