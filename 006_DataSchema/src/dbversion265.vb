''' <summary>
''' Commits the open transaction, then drops reconplus from crrecondescriptions outside a
''' transaction, ignoring any error.
''' </summary>
Public Class dbversion265
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Try
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE crrecondescriptions DROP reconplus")
        Catch ex As Exception

        End Try
    End Sub

End Class
