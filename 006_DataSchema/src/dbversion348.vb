''' <summary>
''' Removes currency data. It drops C_COUNTRY's curcode column, then drops the currency-country and
''' currency-exchange tables with their sequences, each only if its table exists.
''' </summary>
Public Class dbversion348
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()

        Try
            _sync.ExecuteSQL("ALTER TABLE C_COUNTRY DROP curcode")

        Catch ex As Exception
            ' Begins a new transaction when the drop fails, so the steps below still run with one
            ' open.
            _sync.BeginTransaction()
        End Try

        If _sync.TableExists("C_CURRENCY_COUNTRYS") Then
            ' Commits the pending work, then runs the table and sequence drops outside a
            ' transaction.
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("DROP TABLE C_CURRENCY_COUNTRYS")
            _sync.__ExecuteSQLNoTransaction("DROP SEQUENCE C_CURRENCY_COUNTRYS_GEN")
        End If

        If _sync.TableExists("C_CURRENCY_EXCHANGE") Then
            _sync.CommitTransaction()
            _sync.__ExecuteSQLNoTransaction("DROP TABLE C_CURRENCY_EXCHANGE")
            _sync.__ExecuteSQLNoTransaction("DROP SEQUENCE C_CURRENCY_EXCHANGE_GEN")
        End If

        _sync.__ExecuteSQLNoTransaction("Select stockno from stmaster")

        _sync.ExecuteSQL("Select stockno from stmaster")

    End Sub

End Class
