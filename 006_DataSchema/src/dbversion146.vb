''' <summary>
''' UpBeforeSync deletes DBCRAPPLICATION rows whose custno has no dbmaster match; unlike the other
''' UpBeforeSync steps here, errors are not suppressed.
''' </summary>
Public Class dbversion146
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub UpBeforeSync()
        _sync.ExecuteSQL("DELETE FROM DBCRAPPLICATION WHERE custno NOT IN (select custno from dbmaster)")
    End Sub

End Class
