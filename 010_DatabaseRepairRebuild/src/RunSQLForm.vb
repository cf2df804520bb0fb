' Runs the SQL typed into the form against a Firebird database and shows status lines, then the
' returned rows as a text table. A click opens a connection from ConnectionStringBuilder and runs
' the statement in one transaction. It copies each row into a dictionary keyed by lower-cased
' column name. The "ReadOnly" choice uses a read transaction that is rolled back at the end; any
' other choice uses a write transaction that is committed. The rows are then laid out by
' ConsoleTableBuilder through a callback writer that appends to the results box.
Imports FirebirdSql.Data.FirebirdClient

Public Class RunSQLForm
    Public Property ConnectionStringBuilder As FbConnectionStringBuilder

    Private Sub bExecute_Click(sender As Object, e As EventArgs) Handles bExecute.Click
        RichTextBoxResults.Clear()
        Dim sql As String = fSQL.Text
        If String.IsNullOrWhiteSpace(sql) Then
            MsgBox("SQL Required")
            Return
        End If
        ' Compares the selected item with the text "ReadOnly". Shown selects index 0 as the
        ' default.
        Dim rollback As Boolean = (ComboBox1.SelectedItem = "ReadOnly")
        Dim resultsList As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim newTran As New FbTransactionOptions
        If rollback Then
            newTran.TransactionBehavior = FbTransactionBehavior.Read Or FbTransactionBehavior.ReadCommitted Or
                                             FbTransactionBehavior.RecVersion Or FbTransactionBehavior.Wait
        Else
            newTran.TransactionBehavior = FbTransactionBehavior.Write Or FbTransactionBehavior.ReadCommitted Or
                                             FbTransactionBehavior.RecVersion Or FbTransactionBehavior.Wait
        End If
        ' A statement blocked by a lock waits up to three seconds before failing.
        newTran.WaitTimeout = TimeSpan.FromSeconds(3)
        Try
            AppendStatus("Connecting...")
            Using ConnectionFB As New FbConnection(ConnectionStringBuilder.ToString())
                ConnectionFB.Open()
                AppendStatus("Begin Transaction")
                Using tran = ConnectionFB.BeginTransaction(newTran)
                    Using cmd As FbCommand = ConnectionFB.CreateCommand()
                        cmd.Transaction = tran
                        cmd.CommandText = sql
                        Try
                            Using r As FbDataReader = cmd.ExecuteReader()
                                ' Reported once, before any rows are read.
                                AppendStatus($"RecordsAffected:{r.RecordsAffected}")
                                While r.Read()
                                    Dim item As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                                    For i As Integer = 0 To r.FieldCount - 1
                                        Dim colname As String = r.GetName(i)
                                        ' Lower-casing merges columns whose names differ only by
                                        ' case into one key, and the later value wins.
                                        colname = colname.ToLowerInvariant
                                        item(colname) = r.GetValue(i)
                                        ' DBNull becomes Nothing, which ConsoleTableBuilder prints
                                        ' as an empty cell.
                                        If item(colname) Is DBNull.Value Then item(colname) = Nothing
                                    Next
                                    resultsList.Add(item)
                                    GroupBox2.Text = $"Results {resultsList.Count}"
                                End While
                                r.Close()
                            End Using
                        Catch exi As Exception
                            AppendStatus("Rollback Transaction")
                            tran.Rollback()
                            Throw
                        End Try
                    End Using
                    ' Reached only when reading finished without an exception.
                    If rollback Then
                        AppendStatus("Rollback Transaction")
                        tran.Rollback()
                    Else
                        AppendStatus("Commit Transaction")
                        tran.Commit()
                    End If
                End Using
            End Using
            ' With no rows, only the status lines remain in the box.
            If resultsList.Count = 0 Then Return
            Dim r0 As Dictionary(Of String, Object) = resultsList.First
            ' The first row's keys become the column headers. Every row comes from the same
            ' reader, so the values keep the same order.
            Dim builder = New ConsoleTableBuilder(r0.Keys.ToArray)
            Dim strWriter = New ConsoleTableBuilder.CallbackWriter()
            AddHandler strWriter.NewOutput, Sub(s As String)
                                                RichTextBoxResults.AppendText(s)
                                            End Sub
            builder.Writer = strWriter
            Dim row0 = r0.Values
            ' Widths fit the headers and the first row only. A longer value in a later row is cut
            ' to the column width by Write.
            builder.AutoFitColumns(row0.ToArray)
            For Each row In resultsList
                builder.Write(row.Values.ToArray)
            Next
        Catch ex As Exception
            MsgBoxError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the message and stack trace in a dialog and also logs them between markers in the
    ''' results box.
    ''' </summary>
    Private Sub MsgBoxError(ex As Exception)
        MsgBox($"{ex.Message}" & vbCrLf & ex.StackTrace.ToString, MsgBoxStyle.Exclamation)
        AppendStatus("---- ERROR BEGIN ------")
        AppendStatus($"{ex.Message}" & vbCrLf & ex.StackTrace.ToString)
        AppendStatus("---- ERROR END ------")
    End Sub

    Private Sub AppendStatus(ByVal m As String)
        ' Invoke runs the append on the form's UI thread. DoEvents lets each status line repaint
        ' while the click handler is still busy.
        Me.Invoke(Sub()
                      RichTextBoxResults.AppendText(m + vbCrLf)
                      Application.DoEvents()
                  End Sub)
    End Sub

    Private Sub RunSQLForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Gives a default query that returns one row, so a first click shows a small table.
        fSQL.Text = "select * from rdb$database"
        ComboBox1.SelectedIndex = 0
    End Sub
End Class
