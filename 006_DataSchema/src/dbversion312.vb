''' <summary>
''' Before sync, lowers each RDB$FIELDS precision of 12 to 11, then sets the MONEYDETAIL_D entry to
''' precision 15.
''' </summary>
Public Class dbversion312
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        'Precision error - exception datareader overflow
        Dim SQL As String
        Dim X As XElement
        X = <sql>UPDATE RDB$FIELDS
SET RDB$FIELD_PRECISION = 11
WHERE
RDB$FIELD_PRECISION = 12</sql>
        SQL = X.Value
        _sync.ExecuteSQL(SQL)
        ' Runs after the general change, so MONEYDETAIL_D ends at 15 whatever precision it had
        ' before.
        X = <sql>UPDATE RDB$FIELDS
SET RDB$FIELD_PRECISION = 15
WHERE
RDB$FIELD_NAME = 'MONEYDETAIL_D'</sql>
        SQL = X.Value
        _sync.ExecuteSQL(SQL)
    End Sub

End Class
