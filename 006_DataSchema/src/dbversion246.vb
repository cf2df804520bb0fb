''' <summary>
''' After committing the open transaction, fills null stock figures in stmaster outside a
''' transaction. A null stock_available takes the instock value and a null stock_reserved becomes 0.
''' Errors are ignored.
''' </summary>
Public Class dbversion246
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()

        Try
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("UPDATE stmaster SET stock_available = instock WHERE stock_available is null")
            _sync.__ExecuteSQLNoTransaction("UPDATE stmaster SET stock_reserved = 0 WHERE stock_reserved is null")
           Catch ex As Exception

        End Try
    End Sub

End Class
