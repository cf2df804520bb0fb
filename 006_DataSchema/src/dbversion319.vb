' Renumbers gift voucher rows and gift voucher transaction rows before sync, and does nothing if
' INV_GIFT_VOUCHER is absent. For each table, it first collects the replication_autopk values
' already present. Each row then gets the smallest positive number not yet in that list as its new
' replication_autopk, and that number times 100 plus 1 as its new primary key. Each number handed
' out is added to the list, so rows in the same table never share one.
Imports FirebirdSql.Data.FirebirdClient

Public Class dbversion319
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        MyBase.Up()
        
    End Sub

    Public Overrides Sub UpBeforeSync()

        If Not _sync.TableExists("INV_GIFT_VOUCHER") Then Exit Sub

        Dim SQL As String, X As XElement
        X = <sql>
SELECT giftvoucherno,replication_autopk FROM INV_GIFT_VOUCHER
              </sql>
        SQL = X.Value

        Dim values As List(Of Dictionary(Of String, Object))
        values = New List(Of Dictionary(Of String, Object))
        values = _sync.getSQLvalues(SQL)

        ' Holds the numbers already in use, both the existing ones and those given out in the loop
        ' below.
        Dim valueLst As New List(Of Integer)
        Dim replication_autopk As Integer

        For Each row As Dictionary(Of String, Object) In values
            replication_autopk = row("replication_autopk")
            valueLst.Add(replication_autopk)
        Next

        Dim incr As Integer = 1
        For Each row As Dictionary(Of String, Object) In values

            ' Example: with existing values 1 and 3, the first row gets 2 and key 201, and the
            ' next row gets 4 and key 401. incr never goes back, so each search starts from the
            ' last number handed out.
            Do While (valueLst.Contains(incr))
                incr = incr + 1
            Loop

            Dim rep As Integer = incr
            Dim newPK As Integer = incr * 100 + 1
            valueLst.Add(rep)

            ' Matches each row by the key it had when the query read it.
            Dim cmd As FbCommand = _sync.SQLcommand("UPDATE INV_GIFT_VOUCHER SET GIFTVOUCHERNO = @newpk,REPLICATION_AUTOPK = @replication_autopk WHERE GIFTVOUCHERNO = @giftvoucherno")
            cmd.Parameters.Add("giftvoucherno", row("giftvoucherno"))
            cmd.Parameters.Add("newpk", newPK)
            cmd.Parameters.Add("replication_autopk", rep)
            _sync.__ExecuteSQLcommand(cmd)
        Next

        ' Clears the list so the transaction table starts its own set of numbers, again from 1.
        valueLst.Clear()

        values = _sync.getSQLvalues("SELECT giftvouchertransno,replication_autopk FROM INV_GIFT_VOUCHER_TRANSACTION")

        For Each row As Dictionary(Of String, Object) In values
            replication_autopk = row("replication_autopk")
            valueLst.Add(replication_autopk)
        Next

        incr = 1
        For Each row As Dictionary(Of String, Object) In values

            Do While (valueLst.Contains(incr))
                incr = incr + 1
            Loop

            Dim rep As Integer = incr
            Dim newPK As Integer = incr * 100 + 1
            valueLst.Add(rep)

            Dim cmd As FbCommand = _sync.SQLcommand("UPDATE INV_GIFT_VOUCHER_TRANSACTION SET giftvouchertransno = @newpk,REPLICATION_AUTOPK = @replication_autopk WHERE giftvouchertransno = @giftvouchertransno")
            cmd.Parameters.Add("giftvouchertransno", row("giftvouchertransno"))
            cmd.Parameters.Add("newpk", newPK)
            cmd.Parameters.Add("replication_autopk", rep)
            _sync.__ExecuteSQLcommand(cmd)
        Next


      
    End Sub

End Class
