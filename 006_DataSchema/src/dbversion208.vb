Public Class dbversion208
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()

        'Remove unused stuff
        Try
            ' Commits first so the column drops run outside the open transaction.
            _sync.CommitTransaction()
            ' Each drop runs on its own, so a failing drop does not skip the others.
            DropNoTransaction("ALTER TABLE quote DROP auditno")
            DropNoTransaction("ALTER TABLE quote DROP quote")
            DropNoTransaction("ALTER TABLE quote DROP serverno")
            DropNoTransaction("ALTER TABLE quote DROP PROFORMA")

            DropNoTransaction("ALTER TABLE quote DROP WONORLOST")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub DropNoTransaction(sql As String)
        Try
            _sync.__ExecuteSQLNoTransaction(sql)
        Catch ex As Exception

        End Try
    End Sub

End Class
