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
            ' A failing drop skips the remaining drops, since all share one Try.
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP auditno")
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP quote")
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP serverno")
            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP PROFORMA")

            _sync.__ExecuteSQLNoTransaction("ALTER TABLE quote DROP WONORLOST")
        Catch ex As Exception

        End Try

    End Sub

End Class
