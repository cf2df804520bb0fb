Public Class dbversion317
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        Dim SQL As String
        Dim X As XElement
        ' Appends suppinvno directly, with no separator, capped at 254. This runs first, so a
        ' reference that the copy below fills is not appended to again.
        X = <sql>UPDATE crdetail SET reference = left(reference || suppinvno,254) WHERE REFERENCE is not null and suppinvno is not null</sql>
        SQL = X.Value
        _sync.ExecuteSQL(SQL)


        ' Copies suppinvno into empty references, cut to 254 characters.
        X = <sql>UPDATE crdetail SET reference = left(suppinvno,254) WHERE REFERENCE is null and suppinvno is not null</sql>
        SQL = X.Value
        _sync.ExecuteSQL(SQL)
    End Sub

End Class
