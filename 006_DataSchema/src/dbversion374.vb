''' <summary>
''' Before sync, moves the credit note detail columns unitprice_exc and unitprice_inc to the
''' MONEYDETAIL_D domain. Each column is renamed aside, a new column with the old name is added, the
''' values are copied back and the renamed column is dropped.
''' </summary>
Public Class dbversion374
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub


    ''' <summary>
    ''' Takes one column name; the temporary name is that name plus "_type_temp". Example:
    ''' unitprice_exc becomes unitprice_exc_type_temp.
    ''' </summary>
    Private Sub ChangeTypeMoneyToMoneyDetail(ByVal coln As String)
        Dim SQL As String
        Dim x = New Invoice.Inv_Creditnote_Detail
        Dim sch = x.schema
        Dim col As String = coln + "_type_temp"

        ' Drops a temporary column left from an earlier run first, so the rename below does not
        ' collide with it.
        If _sync.ColumnExists(sch.tblname, col) Then
            SQL = String.Format("ALTER TABLE {0} DROP {1}", sch.tblname, col)
            _sync.ExecuteSQL(SQL)
        End If

        SQL = String.Format("ALTER TABLE {0} ALTER COLUMN {1} TO {2}", sch.tblname, coln, col)
        _sync.ExecuteSQL(SQL)

        SQL = String.Format("ALTER TABLE {0} ADD {1} MONEYDETAIL_D", sch.tblname, coln)
        _sync.ExecuteSQL(SQL)
        ' Commits the schema changes and opens a new transaction before the UPDATE writes into the
        ' added column.
        _sync.CommitTransaction()
        _sync.BeginTransaction()

        SQL = String.Format("UPDATE {0} SET {1} = {2}", sch.tblname, coln, col)
        _sync.ExecuteSQL(SQL)

        SQL = String.Format("ALTER TABLE {0} DROP {1}", sch.tblname, col)
        _sync.ExecuteSQL(SQL)

    End Sub

    Public Overrides Sub UpBeforeSync()
        ChangeTypeMoneyToMoneyDetail("unitprice_exc")
        ChangeTypeMoneyToMoneyDetail("unitprice_inc")
    End Sub

    ''' <summary>
    ''' Nothing is done after sync.
    ''' </summary>
    Public Overrides Sub Up()

    End Sub

End Class
