' Holds a thread-safe queue of rows, each a list of column-name/value pairs, beside a Firebird
' command whose parameters AddColumn declares one per column.
Imports System.Collections.Concurrent
Imports FirebirdSql.Data.FirebirdClient

Public Class MelreDorBulkInsert

    Public RowValues As ConcurrentQueue(Of List(Of KeyValuePair(Of String, Object))) = New ConcurrentQueue(Of List(Of KeyValuePair(Of String, Object)))


    Private cmd As FbCommand = New FbCommand

    Public Sub AddColumn(colname As String, coltype As FbDbType)
        cmd.Parameters.Add(colname, coltype)
    End Sub


End Class
