' Builds dbpaymethod, keyed by integer paymethodno, with a 255-length description and a 100-length
' pay_method string, and returns it from schema().
Namespace Customer
Public Class Dbpaymethod
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbpaymethod")
        With tbl
            .PrimaryKey("paymethodno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("pay_method", ddTypes.aString).Length(100)
        End With
        Return tbl
    End Function
End Class
End Namespace
