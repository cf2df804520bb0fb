''' <summary>
''' Schema upgrade step whose Up commits the pending transaction, then runs two crrecondescriptions
''' updates directly outside any transaction, discarding any exception they raise.
''' </summary>
Public Class dbversion266
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        Try
            ' Closes the open transaction before the non-transactional updates below run.
            _sync.CommitTransaction()
            ' Rows 8 and 9 become plus entries; row 9 also joins group 1.
            _sync.__ExecuteSQLNoTransaction("UPDATE crrecondescriptions SET RECONGROUP = 1,IS_PLUS=1 WHERE CRREKONNO = 9")
            _sync.__ExecuteSQLNoTransaction("UPDATE crrecondescriptions SET IS_PLUS=1 WHERE CRREKONNO = 8")
          Catch ex As Exception

        End Try
    End Sub

End Class
