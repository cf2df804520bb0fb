''' <summary>
''' Before sync, rewrites the Firebird system table RDB$FIELDS so that each field definition
''' recorded with precision 18 is recorded with precision 12.
''' </summary>
Public Class dbversion311
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        'Precision error - exception datareader overflow
        Dim SQL As String
        Dim X As XElement
        X = <sql>UPDATE RDB$FIELDS
SET RDB$FIELD_PRECISION = 12
WHERE
RDB$FIELD_PRECISION = 18</sql>
        SQL = X.Value
        _sync.ExecuteSQL(SQL)
    End Sub

End Class
