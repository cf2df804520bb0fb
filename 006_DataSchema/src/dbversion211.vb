''' <summary>
''' Commits the open transaction, then drops the type column from quote outside a transaction,
''' ignoring any error.
''' </summary>
Public Class dbversion211
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Try
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP type")
          Catch ex As Exception

        End Try

    End Sub

End Class
