''' <summary>
''' Commits the open transaction, then drops useredit from quote outside a transaction, ignoring any
''' error.
''' </summary>
Public Class dbversion225
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Try
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP useredit")
          Catch ex As Exception

        End Try

    End Sub

End Class
