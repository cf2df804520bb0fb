' Maps objects derived from DDbase to Firebird rows: it loads them, saves them as an INSERT or as
' an UPDATE of changed columns, deletes them, and runs ad-hoc SQL, all over one lazily opened
' connection. Any operation that finds no open transaction wraps itself in BeginRead/EndRead or
' BeginSave/EndSave. These brackets keep nesting counters, so inner calls join the outer
' transaction and only the outermost End commits; read and save brackets can't be open together.
' Commit and rollback both go through _destroy, which closes the connection and disposes the
' cached commands, so the next call reopens through Connection. ModifiedAfterSave and AfterDelete
' events are queued and fire only after the commit, while a rollback restores the snapshots and
' keys of objects touched in the transaction.
Imports FirebirdSql.Data.FirebirdClient
Imports AppCore
Imports FirebirdSql.Data
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports Newtonsoft.Json

Partial Public Class MelreDorContext
    Inherits BaseMelreDorContext
    Implements ISmartConfigDataProvider


    ''' <summary>
    ''' Passes the count query to Cacher as a lambda under the fixed key "WarehouseCount", so
    ''' whether the query runs again on a later read depends on Cacher.
    ''' </summary>
    Public ReadOnly Property WarehouseCount As Integer
        Get
            Return CInt(Me.Cacher(Function()
                                      Return getSQLvalueInt("select count(*) from STOCK_WAREHOUSE")
                                  End Function, "WarehouseCount"))
        End Get
    End Property

    ''' <summary>
    ''' Commands keyed by their exact SQL text, so a difference in case or spacing gives a separate
    ''' entry. SQLCommand reuses an entry and clears its parameters; _destroy disposes and removes
    ''' every entry, so the cache lasts only as long as one connection.
    ''' </summary>
    Private _commandcache As New Dictionary(Of String, FbCommand)
    ''' <summary>
    ''' Created on first use by GetConnectionAndOpen and set back to Nothing by _destroy after every
    ''' commit or rollback.
    ''' </summary>
    Private _connection As FbConnection
    ''' <summary>
    ''' The single current transaction. Every operation checks it for Nothing to decide whether to
    ''' open its own read or save bracket or to join the caller's.
    ''' </summary>
    Private _transaction As FbTransaction
    ''' <summary>
    ''' Audit rows created by getAuditNo during the current save bracket. The outermost EndSave
    ''' marks them Complete and saves them; BeginSave, commit, rollback and _destroy clear the list.
    ''' </summary>
    Private _audit_trails As MelreDorBindingList(Of Common.C_Audit_Trail)
    ''' <summary>
    ''' True while rows are being turned into objects by List, _Load, _LoadInto and the
    ''' event-streaming readers.
    ''' </summary>
    Public _loading As Boolean
    ''' <summary>
    ''' Nesting depth of BeginSave calls. A value above zero blocks BeginRead, and the matching
    ''' EndSave that brings it to zero commits.
    ''' </summary>
    Private _save_counter As Integer = 0
    ''' <summary>
    ''' Nesting depth of BeginRead calls. A value above zero blocks BeginSave, and EndRead commits
    ''' when it returns to zero.
    ''' </summary>
    Private _read_counter As Integer = 0
    ''' <summary>
    ''' Objects inserted in the current transaction. RollbackTransaction clears their primary key
    ''' and snapshot so that a later Save inserts them again; filled only when __FireEvents is on.
    ''' </summary>
    Private _objects_inserted_in_transaction As New List(Of DDbase)
    ''' <summary>
    ''' Maps each object updated in the current transaction to its _fromDB snapshot from before the
    ''' update, so RollbackTransaction can put that snapshot back and the changes are sent again on
    ''' the next Save.
    ''' </summary>
    Private _objects_updated_in_transaction As New Dictionary(Of DDbase, Dictionary(Of String, Object))
    Private _connection_string As String
    ''' <summary>
    ''' Objects waiting for ModifiedAfterSave. The outermost EndSave drains this queue after the
    ''' commit, and the outermost BeginSave replaces it with a fresh queue.
    ''' </summary>
    Private _endsave_modified As New ConcurrentQueue(Of DDbase)
    ''' <summary>
    ''' Objects waiting for AfterDelete, drained after the commit in the same way as
    ''' _endsave_modified.
    ''' </summary>
    Private _endsave_deleted As New ConcurrentQueue(Of DDbase)
    ''' <summary>
    ''' Taken only by _destroy, so two teardowns can't dispose the cached commands at the same time.
    ''' </summary>
    Private _lock As New Object
    ''' <summary>
    ''' Set by getSQLvalues from the reader's RecordsAffected after each query it runs.
    ''' </summary>
    Public _RecordsAffected As Integer
    ''' <summary>
    ''' Shared switch for every context. While it is False, RecordTiming returns at once and records
    ''' nothing.
    ''' </summary>
    Public Shared __EnableTiming As Boolean = False

    ''' <summary>
    ''' Gives each transaction object a stable numeric id, so that timings recorded under the same
    ''' transaction carry the same TransactionID.
    ''' </summary>
    Private Shared __obids As New System.Runtime.Serialization.ObjectIDGenerator()

    ''' <summary>
    ''' One recorded statement execution, collected in __sql_timings and summarised by
    ''' PrintTimingsToConsole.
    ''' </summary>
    Public Class SqlStatementExecuted


        ''' <summary>
        ''' Holds the caller's stack trace followed by the SQL text, not the SQL alone; see
        ''' RecordTiming.
        ''' </summary>
        Public Property [SQL] As String
        Public Property [DurationMS] As Decimal
        ''' <summary>
        ''' Left at the default 0 when the statement ran with no transaction open.
        ''' </summary>
        Public Property [TransactionID] As Long
    End Class


    ''' <summary>
    ''' Shared by all contexts and created by the first RecordTiming call that runs with timing
    ''' enabled.
    ''' </summary>
    Public Shared __sql_timings As List(Of SqlStatementExecuted)


    ''' <summary>
    ''' Appends one timing entry when __EnableTiming is on. The duration comes from the caller's
    ''' QueryTimer in milliseconds.
    ''' </summary>
    Public Sub RecordTiming(sql As String, el As Decimal)

        If __EnableTiming = False Then Return
        If __sql_timings Is Nothing Then
            __sql_timings = New List(Of SqlStatementExecuted)
        End If
        Dim trace As String
        Dim result As SqlStatementExecuted

        ' The stack trace is placed in front of the SQL, so the same statement run from two
        ' different call sites forms two separate groups in PrintTimingsToConsole.
        trace = New StackTrace().ToString()
        result = New SqlStatementExecuted
        result.SQL = trace & vbCrLf & sql
        result.DurationMS = el
        ' The empty branch leaves TransactionID at 0 for statements run with no transaction.
        If _transaction Is Nothing Then
        Else
            result.TransactionID = __obids.GetId(_transaction, False)
        End If
        __sql_timings.Add(result)
    End Sub


    ''' <summary>
    ''' Groups the entries by the combined trace-and-SQL text, adds up their durations and prints
    ''' the groups in ascending order of total time, so the most expensive group appears last. For
    ''' example, two runs of 3 ms and 5 ms from the same place print as 8.00 milliseconds with a
    ''' count of 2.
    ''' </summary>
    Public Shared Sub PrintTimingsToConsole()
        ' Expects RecordTiming to have created __sql_timings already; it reads the shared list
        ' directly.
        Dim rows = __sql_timings.GroupBy(Function(l) l.SQL).Select(Function(cl) New With {.sql = cl.First.SQL, .count = cl.Count, .DurationMS = cl.Sum(Function(a) a.DurationMS)})

        Dim rowsO = rows.OrderBy(Function(row) row.DurationMS)
        For Each row In rowsO
            Console.WriteLine("--------------------------------------")
            Console.WriteLine("{0:n2} miliseconds", row.DurationMS)
            Console.WriteLine("{0:n2} count", row.count)
            Console.WriteLine(row.sql)
            Console.WriteLine("**************************************")
        Next
    End Sub


    ''' <summary>
    ''' Returns the shared connection after making sure it is open. It creates the connection on
    ''' first use, opens it when Closed, and closes and reopens it when Broken. For an FbException
    ''' that DatabaseConnectionFailureException.IsRelevent accepts, it waits 500 ms and recurses:
    ''' retry counts 0 to 3 retry, and at count 4 it throws. That gives five attempts and about 2
    ''' seconds of waiting in all; any other FbException is rethrown unchanged.
    ''' </summary>
    Private Function GetConnectionAndOpen(Optional retrycount As Integer = 0) As FbConnection
        Try
            If _connection Is Nothing Then
                _connection = New FbConnection(_connection_string)
            End If
            If _connection.State = ConnectionState.Closed Then
                _connection.Open()
            ElseIf _connection.State = ConnectionState.Broken Then
                _connection.Close()
                _connection.Open()
            End If
            Return _connection
        Catch ex As FbException
            AppCore.Utils.PreserveStackTrace(ex)
            If DatabaseConnectionFailureException.IsRelevent(ex) Then
                If retrycount >= 4 Then
                    Throw New DatabaseConnectionFailureException(ex)
                Else
                    System.Threading.Thread.Sleep(500)
                    Return GetConnectionAndOpen(retrycount + 1)
                End If
            Else
                Throw
            End If

        End Try

    End Function

    ''' <summary>
    ''' Every read of this property goes through GetConnectionAndOpen, so callers never open the
    ''' connection themselves and always get an open one or an exception.
    ''' </summary>
    Private ReadOnly Property Connection As FbConnection
        Get
            Return GetConnectionAndOpen()
        End Get
    End Property

    ''' <summary>
    ''' Wraps the opened connection in FbDatabaseInfo so callers can query server-side database
    ''' statistics.
    ''' </summary>
    Public Function _DatabaseInfo() As FirebirdSql.Data.FirebirdClient.FbDatabaseInfo
        Dim perf As New FirebirdSql.Data.FirebirdClient.FbDatabaseInfo(Me.Connection)
        Return perf
    End Function


    ''' <summary>
    ''' Counts the entries in Firebird's MON$ATTACHMENTS monitoring table other than this context's
    ''' own connection.
    ''' </summary>
    Public Function _DatabaseConnectionCount() As Integer
        Return CType(Me.getSQLvalueInt("select count(*) from MON$ATTACHMENTS where mon$attachment_id <> current_connection"), Integer)
    End Function

    ''' <summary>
    ''' Only stores the connection string; no connection is opened until the first command or
    ''' transaction needs one.
    ''' </summary>
    Public Sub New(app As AppClass, constr As String)
        MyBase.New(app)
        _connection_string = constr
    End Sub

    ''' <summary>
    ''' Teardown after a commit or rollback goes through _destroy like Shutdown does, so the next
    ''' operation starts on a new connection with an empty command cache.
    ''' </summary>
    Private Sub CloseConnection()
        Me._destroy()
    End Sub

    Public Sub Shutdown()
        Me._destroy()
    End Sub

    ''' <summary>
    ''' Disposes every cached command and closes the connection under _lock. Any exception along the
    ''' way is swallowed, and the Finally block always clears the connection, transaction and audit
    ''' list, so the next Connection read starts over.
    ''' </summary>
    Private Sub _destroy()
        SyncLock _lock
            Try
                ' The keys are copied with ToList because removing entries from the dictionary
                ' while enumerating its live Keys collection would throw.
                For Each key As String In Me._commandcache.Keys.ToList
                    Try
                        Dim cmd As FbCommand = Me._commandcache(key)
                        cmd.Dispose()
                        Me._commandcache.Remove(key)
                    Catch ex As Exception

                    End Try

                Next

                If _connection IsNot Nothing Then
                    _connection.Close()
                End If
                If _transaction IsNot Nothing Then
                    Throw New Exception("D")
                End If
            Catch ex As Exception
            Finally
                _connection = Nothing
                _transaction = Nothing
                _audit_trails = Nothing
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Creates a query builder bound to this context. AllWhere and AllWhereProp build on it.
    ''' </summary>
    Public Function NewQuery(Of T As {DDbase, New})() As MelreDorQuery(Of T)
        Return New MelreDorQuery(Of T)(Me)
    End Function

    Private Function SQLCommand(sql As String, parameters As Object) As FbCommand
        ' The check compares exact types, so a subclass of the dictionary type goes through the
        ' reflection path instead.
        If parameters IsNot Nothing AndAlso GetType(Dictionary(Of String, Object)) Is parameters.GetType Then
            Return SQLCommand(sql, CType(parameters, Dictionary(Of String, Object)))
        End If

        Dim cmd As FbCommand = SQLCommand(sql)
        If parameters IsNot Nothing Then
            Dim sqlmin As String = sql.ToLowerInvariant
            For Each prop As System.Reflection.PropertyInfo In parameters.GetType.GetProperties
                If sqlmin.Contains(String.Format("@{0}", prop.Name.ToLowerInvariant)) Then
                    cmd.Parameters.Add(prop.Name, prop.GetValue(parameters, Nothing))
                End If
            Next
        End If
        Return cmd
    End Function

    Private Function SQLCommand(sql As String, parameters As Dictionary(Of String, Object)) As FbCommand
        Dim cmd As FbCommand = SQLCommand(sql)
        If parameters IsNot Nothing Then
            Dim sqlmin As String = sql.ToLowerInvariant
            For Each key In parameters.Keys
                If sqlmin.Contains(String.Format("@{0}", key.ToLowerInvariant)) Then
                    Dim value = parameters(key)
                    If value Is Nothing Then
                        cmd.Parameters.Add(key, FbDbType.Array)
                    Else
                        cmd.Parameters.Add(key, value)
                    End If

                End If
            Next
        End If
        Return cmd
    End Function

    ''' <summary>
    ''' Rebuilds cmdIn as a cached command for the same text. The parameters are copied into a list
    ''' first because SQLCommand(sql) may return this very object from the cache and clear its
    ''' Parameters. Each parameter is recreated from its name and value only, so any explicit type
    ''' or size set on the original is not carried over.
    ''' </summary>
    Private Function SQLCommand(cmdIn As FbCommand) As FbCommand
        Dim params As New List(Of FbParameter)
        For Each param As FbParameter In cmdIn.Parameters
            params.Add(param)
        Next

        Dim sql As String = cmdIn.CommandText
        If sql Is Nothing Then
            ' A command with no text can't be looked up in the cache, so it is rejected here
            ' before SQLCommand(sql) would run.
            Throw New Exception("FbCommand contains no SQL CommandText")
        End If
        Dim cmd As FbCommand = SQLCommand(sql)
        For Each p As FbParameter In params
            cmd.Parameters.Add(New FbParameter(p.ParameterName, p.Value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns the cached command for this exact text, or creates and caches a new one. The
    ''' connection is fetched first, which opens it if needed. Transaction and Connection are
    ''' reassigned on every call because both objects are replaced after each commit or rollback,
    ''' and a cached command must point at the current ones.
    ''' </summary>
    Public Function SQLCommand(sql As String) As FbCommand
        Dim cn As FbConnection = Me.Connection
        Dim cmd As FbCommand

        If Me._commandcache.ContainsKey(sql) Then
            cmd = Me._commandcache(sql)
            cmd.Parameters.Clear()
        Else
            cmd = cn.CreateCommand()
            cmd.CommandType = CommandType.Text
            cmd.CommandText = sql
            Me._commandcache(sql) = cmd
        End If
        ' This may be Nothing; callers that open their own bracket after building the command
        ' assign the transaction again before executing.
        cmd.Transaction = _transaction
        cmd.Connection = cn
        Return cmd
    End Function

    ''' <summary>
    ''' Copies row values onto the public fields and properties of T whose lowercased name equals a
    ''' row key; getSQLvalues produces lowercased keys. Fields receive the raw value. Properties of
    ''' type Int32 get a CInt conversion, Boolean properties get True only for the value 1, and
    ''' Nothing is assigned as it is. Members with no matching key keep their current values.
    ''' </summary>
    Private Function SetRowOnObject(Of T)(row As Dictionary(Of String, Object), ByRef ob As T) As T

        Dim t1 As Type = GetType(T)
        For Each prop As System.Reflection.FieldInfo In t1.GetFields()
            Dim propname As String = prop.Name.ToLowerInvariant
            If row.ContainsKey(propname) Then
                prop.SetValue(ob, row(propname))
            End If

        Next
        For Each prop As System.Reflection.PropertyInfo In t1.GetProperties()
            Dim propname As String = prop.Name.ToLowerInvariant
            If row.ContainsKey(propname) Then
                If row(propname) Is Nothing Then
                    prop.SetValue(ob, Nothing, Nothing)
                Else
                    Dim propvalue = row(propname)
                    If prop.PropertyType Is GetType(Int32) Then
                        propvalue = CInt(propvalue)
                    End If
                    If prop.PropertyType Is GetType(Boolean) Then
                        ' A column holding 1 gives True, while 0, 2 or any other number gives
                        ' False. A value that CInt can't convert throws InvalidCastException.
                        propvalue = CInt(propvalue) = 1
                    End If
                    prop.SetValue(ob, propvalue, Nothing)
                End If

            End If
        Next
        Return ob
    End Function

    ''' <summary>
    ''' Fills ob from the first result row only. When the query returns no rows, ob comes back
    ''' unchanged.
    ''' </summary>
    Public Function getSQLrowIntoObject(Of T)(sql As String, parameters As Object, ByRef ob As T) As T
        Dim o = getSQLvalues(sql, parameters)
        If o.Count = 0 Then
            Return ob
        End If
        Dim row As Dictionary(Of String, Object) = o(0)
        Return SetRowOnObject(Of T)(row, ob)
    End Function

    ''' <summary>
    ''' Builds one new T per result row through SetRowOnObject. An empty result gives an empty list.
    ''' </summary>
    Public Function getSQLvaluesInto(Of T As New)(sql As String, Optional parameters As Object = Nothing) As List(Of T)
        Dim o = getSQLvalues(sql, parameters)
        getSQLvaluesInto = New List(Of T)
        For Each row In o
            Dim result As New T
            Call SetRowOnObject(Of T)(row, result)
            getSQLvaluesInto.Add(result)
        Next
    End Function


    ''' <summary>
    ''' Casting Nothing to the dictionary type makes the compiler pick the dictionary overload,
    ''' which then adds no parameters.
    ''' </summary>
    Public Function getSQLvalues(sql As String) As List(Of Dictionary(Of String, Object))
        Return getSQLvalues(SQLCommand(sql, CType(Nothing, Dictionary(Of String, Object))))
    End Function

    Public Function getSQLvalues(sql As String, parameters As Object) As List(Of Dictionary(Of String, Object))
        Return getSQLvalues(SQLCommand(sql, parameters))
    End Function

    ''' <summary>
    ''' Returns the first column of each row, taking the first key that getSQLvalues inserted for
    ''' that row, which it fills in column order. NULL values come back as Nothing, and an empty
    ''' result gives an empty list.
    ''' </summary>
    Public Function getSQLScalarValues(sql As String, parameters As Object) As List(Of Object)
        Dim o = getSQLvalues(SQLCommand(sql, parameters))
        Dim r As IEnumerable(Of Object) = From row In o
                                          Select row(row.Keys(0))

        Return r.ToList

    End Function

    ''' <summary>
    ''' The Object value is converted to T when it is added to the list, so a value that can't be
    ''' converted throws during the loop.
    ''' </summary>
    Public Function getSQLScalarValues(Of T)(sql As String, Optional parameters As Object = Nothing) As List(Of T)
        Dim o = getSQLvalues(SQLCommand(sql, parameters))
        Dim sclist As New List(Of T)
        For Each row In o
            sclist.Add(row(row.Keys(0)))
        Next
        Return sclist

    End Function

    Public Function getSQLScalarValuesInteger(sql As String, Optional parameters As Object = Nothing) As List(Of Int32)
        Return getSQLScalarValuesInteger(SQLCommand(sql, parameters))
    End Function

    ''' <summary>
    ''' Converts the first column of each row with CType. A NULL, already turned into Nothing by
    ''' getSQLvalues, converts to 0, so column values 7, NULL and 9 give 7, 0 and 9.
    ''' </summary>
    Private Function getSQLScalarValuesInteger(cmd As FbCommand) As List(Of Int32)
        Dim o = getSQLvalues(cmd)
        Dim sclist As New List(Of Int32)
        Dim val As Int32
        For Each row In o
            val = CType(row(row.Keys(0)), Int32)
            sclist.Add(val)
        Next
        Return sclist

    End Function


    ''' <summary>
    ''' Runs a reader and returns each row as a dictionary keyed by the lowercased column name, with
    ''' DBNull turned into Nothing. The column map is built from the first row and reused for the
    ''' rest, and an empty result returns an empty list. When two columns share a name, the later
    ''' value overwrites the earlier one in the row. A read bracket is opened only when no
    ''' transaction exists, and timing is recorded after EndRead.
    ''' </summary>
    Public Function getSQLvalues(cmd As FbCommand) As List(Of Dictionary(Of String, Object))
        Dim useTransaction As Boolean = False

        If _transaction Is Nothing Then
            useTransaction = True
        End If

        Dim result As New List(Of Dictionary(Of String, Object))

        If useTransaction Then
            BeginRead()
        End If

        Dim jst As QueryTimer = QueryTimer.Start
        ' The transaction is assigned again because BeginRead may have created it after the
        ' command was built with no transaction.
        cmd.Transaction = _transaction
        Dim colmap As Dictionary(Of Int32, String) = Nothing
        Try
            Using dr As FbDataReader = cmd.ExecuteReader
                _RecordsAffected = dr.RecordsAffected
                Do While dr.Read
                    If colmap Is Nothing Then
                        colmap = New Dictionary(Of Int32, String)(dr.FieldCount)
                        For i = 0 To dr.FieldCount - 1
                            Dim cn As String = dr.GetName(i)
                            cn = cn.ToLowerInvariant
                            colmap(i) = cn
                        Next
                    End If
                    Dim row As New Dictionary(Of String, Object)(dr.FieldCount)
                    For i = 0 To dr.FieldCount - 1
                        Dim value As Object = dr.GetValue(i)
                        If IsDBNull(value) Then
                            value = Nothing
                        End If
                        Dim cn As String = colmap(i)
                        row(cn) = value
                    Next
                    result.Add(row)
                Loop

            End Using
        Catch ex As FbException
            ' Rolls back only a bracket this call opened itself; inside a caller's transaction the
            ' caller decides what to do with the failure.
            If useTransaction Then RollbackTransaction()
            Me.FbExceptionConverterThrower(ex, Nothing)
            ' Only satisfies the compiler, since FbExceptionConverterThrower always throws.
            Return Nothing
        End Try

        If useTransaction Then
            EndRead()
        End If
        jst.StopAndLogAsSQL(cmd.CommandText)
        RecordTiming(cmd.CommandText, jst.StopMS)
        Return result
    End Function


    ''' <summary>
    ''' Each public property of the parameter object becomes one AddWhere condition on the query.
    ''' Passing Nothing adds no conditions at all.
    ''' </summary>
    Public Function AllWhere(Of T As {DDbase, New})(parameters As Object) As MelreDorBindingList(Of T)
        Dim q As MelreDorQuery(Of T) = Me.NewQuery(Of T)()
        If parameters IsNot Nothing Then
            For Each prop As System.Reflection.PropertyInfo In parameters.GetType.GetProperties
                q.AddWhere(prop.Name, prop.GetValue(parameters, Nothing))
            Next
        End If
        q.Run()
        Return q.List
    End Function

    ''' <summary>
    ''' Same as AllWhere, but for a single column name and value given directly.
    ''' </summary>
    Public Function AllWhereProp(Of T As {DDbase, New})(whereprop As String, whereval As Object) As MelreDorBindingList(Of T)

        Dim q As MelreDorQuery(Of T) = Me.NewQuery(Of T)()
        q.AddWhere(whereprop, whereval)
        q.Run()
        Return q.List
    End Function

    ''' <summary>
    ''' Builds the command through the cache, then delegates to the List overload that fills a new
    ''' list.
    ''' </summary>
    Public Function List(Of T As {DDbase, New})(sql As String) As MelreDorBindingList(Of T)
        Dim cmd As FbCommand = Me.SQLCommand(sql)
        Return Me.List(Of T)(cmd)
    End Function


    Public Function List(Of T As {DDbase, New})(cmd As FbCommand) As MelreDorBindingList(Of T)
        Dim mylist As New MelreDorBindingList(Of T)
        Return Me.List(Of T)(cmd, mylist)

    End Function

    Public ReadOnly Property IsTransactionActive As Boolean
        Get
            Return _transaction IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' True while any BeginSave bracket is open, because the counter is above zero.
    ''' </summary>
    Public ReadOnly Property SaveRequired As Boolean
        Get
            Return _save_counter > 0
        End Get
    End Property

    ''' <summary>
    ''' Only the Closed state counts as not open, so a Broken connection reports True.
    ''' </summary>
    Public ReadOnly Property IsConnectionOpen As Boolean
        Get
            If _connection Is Nothing Then
                Return False
            End If
            Return _connection.State <> ConnectionState.Closed
        End Get
    End Property

    ''' <summary>
    ''' Reports progress as the number of rows read so far: 0 at the start, the running count at
    ''' most about every 200 ms, and the final count once reading ends.
    ''' </summary>
    Public Event ListRetrieve(idx As Int32)
    Private Sub FireListRetrieve(idx As Int32)
        RaiseEvent ListRetrieve(idx)
    End Sub

    ''' <summary>
    ''' Clears mylist and fills it with one new T per row. It opens a read bracket only when no
    ''' transaction exists, and if BeginRead throws InvalidOperationException it carries on without
    ''' its own bracket. Each object gets this context, is filled from the reader through the column
    ''' map and, unless LightweightQueryMode is set, keeps a _fromDB snapshot. After reading, the
    ''' read bracket ends before AfterLoad fires for every object inside its own save bracket,
    ''' because read and save brackets can't be open at the same time.
    ''' </summary>
    Public Function List(Of T As {DDbase, New})(cmdIn As FbCommand, mylist As MelreDorBindingList(Of T), Optional LightweightQueryMode As Boolean = False) As MelreDorBindingList(Of T)
        FireListRetrieve(0)
        Dim sql As String = cmdIn.CommandText
        _loading = True

        mylist.Clear()

        Dim cnt As Int64 = 0
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        End If
        If useTransaction Then
            Try
                BeginRead()
            Catch ex As InvalidOperationException
                useTransaction = False
            End Try
        End If

        Dim jst As QueryTimer = QueryTimer.Start
        ' Copies cmdIn into a cached command so the reader runs on the current connection and
        ' transaction, not on whatever cmdIn was bound to.
        Dim cmd As FbCommand = SQLCommand(cmdIn)
        cmd.Connection = Me.Connection
        cmd.Transaction = _transaction

        Dim strt As Date = Date.Now
        Try
            Using dr As FbDataReader = cmd.ExecuteReader
                Dim colmap As Dictionary(Of String, Int32) = Nothing
                Do While dr.Read
                    If colmap Is Nothing Then
                        colmap = New Dictionary(Of String, Int32)(dr.FieldCount)
                        For i As Int32 = 0 To dr.FieldCount - 1
                            Dim cn As String = dr.GetName(i)
                            cn = cn.ToLowerInvariant
                            colmap(cn) = i
                        Next
                    End If

                    Dim newob As New T
                    newob._ddx = Me
                    newob.__LoadingMode = True
                    ' The column map goes from lowercased column name to ordinal and is built once
                    ' from the first row.
                    newob._FromSQLReader(dr, colmap)
                    If LightweightQueryMode Then
                    Else
                        ' The snapshot is the baseline that _update_changed_fields compares
                        ' against. Lightweight objects get none, so Save chooses between insert
                        ' and update by their primary key alone.
                        newob._fromDB = newob._ToDictionary()
                    End If
                    newob.__forceInsert = False
                    newob.__LoadingMode = False
                    cnt += 1
                    Dim nw As Date = Date.Now
                    ' Fires a progress event only when more than 200 ms have passed since the last
                    ' one. For example, 1000 rows read evenly over one second produce about four
                    ' events during reading, plus the final one.
                    If (nw - strt).TotalMilliseconds > 200 Then
                        FireListRetrieve(CType(cnt, Int32))
                        strt = nw
                    End If


                    mylist.Add(newob)

                Loop
            End Using
            FireListRetrieve(CType(cnt, Int32))
        Catch ex As FbException
            If useTransaction Then
                RollbackTransaction()
            End If
            Me.FbExceptionConverterThrower(ex, Nothing, sql)
            Return Nothing
        End Try
        RecordTiming(sql, jst.StopMS())
        If useTransaction Then
            EndRead()
        End If
        ' Lightweight mode skips AfterLoad as well as the snapshot.
        If Not LightweightQueryMode Then
            If useTransaction Then
                BeginSave()
            End If
            For Each o In mylist
                ' AfterLoad handlers run inside one shared save bracket, so any saves they make
                ' join a single write transaction that EndSave then commits.
                o.__fire_event_AfterLoad()
            Next
            If useTransaction Then
                EndSave()
            End If
        End If
        _loading = False
        UpdateConnectionStats()
        Return mylist
    End Function


    Public Event CmdResultEvent(curIDX As Int64, row As DDbase)

    ''' <summary>
    ''' Streams each row to CmdResultEvent instead of collecting a list. Each row is read into a
    ''' lowercased dictionary with NULLs as Nothing, applied through __SetColumnData and given a
    ''' snapshot unless in lightweight mode. AfterLoad fires before the event is raised. The command
    ''' is bound to the connection and transaction only when this call opens its own read bracket,
    ''' so inside an existing transaction the caller must pass a command that is already bound. Any
    ''' exception rolls back only its own bracket and is rethrown without conversion.
    ''' </summary>
    Public Overloads Sub GetCmdResultViaEvent(Of T As {DDbase, New})(cmd As FbCommand, Optional LightweightQueryMode As Boolean = False)
        Dim lstrow As T
        Dim sql As String = cmd.CommandText
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        End If
        Dim orighash As Dictionary(Of String, Object) = Nothing
        If LightweightQueryMode Then

        Else
            lstrow = New T
            lstrow._ddx = Me
            orighash = Me.__GetColumnData(lstrow)
        End If
        _loading = True
        Dim curIDX As Int64 = 0
        Dim jst As QueryTimer = QueryTimer.Start
        If useTransaction Then
            BeginRead()
            cmd.Connection = Me.Connection
            cmd.Transaction = _transaction
        End If
        Try
        Using dr As FbDataReader = cmd.ExecuteReader
            Do While dr.Read
                Dim row As New Dictionary(Of String, Object)
                For i As Int32 = 0 To dr.FieldCount - 1
                    Dim colname As String = dr.GetName(i)
                    colname = colname.ToLowerInvariant
                    If dr.IsDBNull(i) Then
                        row(colname) = Nothing
                    Else
                        row(colname) = dr.GetValue(i)
                    End If
                Next
                lstrow = New T
                lstrow._ddx = Me
                lstrow.__LoadingMode = True
                Me.__SetColumnData(lstrow, row)
                If LightweightQueryMode Then
                Else
                    lstrow._fromDB = Me.__GetColumnData(lstrow)
                End If
                lstrow.__forceInsert = False
                lstrow.__LoadingMode = False
                ' Unlike List, AfterLoad fires here while the read bracket is still open, once per
                ' row.
                lstrow.__fire_event_AfterLoad()

                ' curIDX is the zero-based position of the row in the result.
                RaiseEvent CmdResultEvent(curIDX, lstrow)
                curIDX += 1
            Loop

        End Using
        Catch ex As Exception
            If useTransaction Then RollbackTransaction()
            Throw
        End Try
        If useTransaction Then
            EndRead()
        End If
        jst.StopAndLogAsSQL(cmd.CommandText)
        _loading = False

        UpdateConnectionStats()
    End Sub


    Public Event CmdResultEventDic(curIDX As Int64, row As Dictionary(Of String, Object))

    ''' <summary>
    ''' Streams raw row dictionaries with lowercased keys and NULLs as Nothing, without building
    ''' objects or recording timing. The bracket and binding rules are the same as in
    ''' GetCmdResultViaEvent.
    ''' </summary>
    Public Overloads Sub GetCmdResultViaEventDic(cmd As FbCommand)
        Dim lstrow As Dictionary(Of String, Object)
        Dim sql As String = cmd.CommandText
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        End If
        Dim orighash As Dictionary(Of String, Object) = Nothing
        _loading = True
        Dim curIDX As Int64 = 0
        If useTransaction Then
            BeginRead()
            cmd.Connection = Me.Connection
            cmd.Transaction = _transaction
        End If
        Try
        Using dr As FbDataReader = cmd.ExecuteReader
            Do While dr.Read
                lstrow = New Dictionary(Of String, Object)(dr.FieldCount)
                For i As Int32 = 0 To dr.FieldCount - 1
                    Dim colname As String = dr.GetName(i)
                    colname = colname.ToLowerInvariant
                    If dr.IsDBNull(i) Then
                        lstrow(colname) = Nothing
                    Else
                        lstrow(colname) = dr.GetValue(i)
                    End If
                Next

                RaiseEvent CmdResultEventDic(curIDX, lstrow)
                curIDX += 1
            Loop

        End Using
        Catch ex As Exception
            If useTransaction Then RollbackTransaction()
            Throw
        End Try
        If useTransaction Then
            EndRead()
        End If
        _loading = False

        UpdateConnectionStats()
    End Sub

    ''' <summary>
    ''' A new instance of T supplies the select-all SQL, which then goes through List like any other
    ''' query.
    ''' </summary>
    Public Function All(Of T As {DDbase, New})() As MelreDorBindingList(Of T)
        Dim t1 As New T
        Dim sql As String = t1.__SQL_Select_All
        Return Me.List(Of T)(sql)
    End Function

    ''' <summary>
    ''' Reloads the row into the same instance by passing it to _Load as the existing object, which
    ''' also refreshes its snapshot and fires AfterLoad.
    ''' </summary>
    Public Sub Refresh(Of T As {DDbase, New})(ByRef ob As T)
        Me._Load(ob.__primarykey, ob)

    End Sub

    ''' <summary>
    ''' Returns a separate, freshly loaded instance; the object passed in is left as it was.
    ''' </summary>
    Public Function Reload(Of T As {DDbase, New})(ByRef ob As T) As T
        Return Me.Load(Of T)(ob.__primarykey)
    End Function

    ''' <summary>
    ''' Loads from database only once per transaction
    ''' </summary>
    Public Function LoadCached(Of T As {DDbase, New})(prikey As Object) As T
        ' The cache key is the full type name of T together with the primary key.
        Return CType(Me.Cacher(Function()
                                   Return Me._Load(Of T)(prikey, Nothing)
                               End Function, GetType(T).ToString, prikey), T)
    End Function

    ''' <summary>
    ''' Stores ob under the same type-name and primary-key key that LoadCached reads.
    ''' </summary>
    Public Sub CacheObject(Of T As {DDbase, New})(ob As T)
        Me.CacheSet(ob, GetType(T).ToString, ob.__primarykey)
    End Sub

    Public Overrides Function Load(Of T As {DDbase, New})(prikey As Object) As T
        Return Me._Load(Of T)(prikey, Nothing)
    End Function


    ''' <summary>
    ''' Identical to Load except that AfterLoad is not fired; the snapshot is still taken.
    ''' </summary>
    Public Function LoadFast(Of T As {DDbase, New})(prikey As Object) As T
        Return Me._Load(Of T)(prikey, Nothing, False)
    End Function

    ''' <summary>
    ''' Returns one shared instance of T per full type name for all contexts. _Load, Exists and
    ''' similar methods read table metadata from it: __table, __pkcolname and __SQL_Select_All. Two
    ''' callers arriving together may each create an instance; the later assignment stays in the
    ''' cache.
    ''' </summary>
    Private Function TemplateInstance(Of T As {DDbase, New})() As T
        Dim templatename As String = GetType(T).ToString
        Dim tmpinst As T = Nothing
        If TemplateInstanceCache.TryGetValue(templatename, tmpinst) Then
            Return tmpinst
        Else
            tmpinst = New T
            TemplateInstanceCache(templatename) = tmpinst
        End If
        Return tmpinst
    End Function

    Private Shared TemplateInstanceCache As New ConcurrentDictionary(Of String, Object)

    Private Function _Load(Of T As {DDbase, New})(prikey As Object, Optional existing As T = Nothing, Optional fireevent As Boolean = True) As T
        Dim result As T

        result = Me.TemplateInstance(Of T)()
        result._ddx = Me
        _loading = True
        Dim tabl As String
        Dim found As Boolean = False

        If result.__table Is Nothing Then
            tabl = "(" & result.__SQL_Select_All & ")"
        Else
            tabl = result.__table
        End If

        found = False
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        Else
            useTransaction = False
        End If
        If useTransaction Then
            BeginRead(False)
        End If
        Dim jst As QueryTimer = QueryTimer.Start
        ' The table and key column names are placed into the text with String.Format; only the key
        ' value is sent as a parameter.
        Dim sql As String = String.Format("select * from {0} where {1} = @pk", tabl, result.__pkcolname)

        Dim cmd As FbCommand = SQLCommand(sql)
        cmd.Parameters.Add(New FbParameter("pk", prikey))
        Try
        Using dr As FbDataReader = cmd.ExecuteReader

            Do While dr.Read
                found = True
                Dim colmap As New Dictionary(Of String, Int32)(dr.FieldCount)
                For i As Int32 = 0 To dr.FieldCount - 1
                    Dim cn As String = dr.GetName(i)
                    cn = cn.ToLowerInvariant
                    colmap(cn) = i
                Next
                If existing IsNot Nothing Then
                    result = existing
                Else
                    result = New T
                End If

                result._ddx = Me
                result.__LoadingMode = True
                result._FromSQLReader(dr, colmap)
                result.__LoadingMode = False
            Loop
        End Using
        Catch ex As Exception
            If useTransaction Then RollbackTransaction()
            Throw
        End Try
        jst.StopAndLogAsSQL(sql)

        RecordTiming(sql, jst.StopMS)
        If useTransaction Then
            EndRead()

        End If

        If Not found Then
            _loading = False

            Throw New DatabaseNotFoundException(String.Format("{0} #{1} not found in database", result.GetType.Name, prikey))
        End If

        ' Taking the snapshot straight after loading means an immediate Save finds no changed
        ' columns and sends no UPDATE.
        result._fromDB = result._ToDictionary


        result.__forceInsert = False


        _loading = False
        If fireevent Then
            result.__fire_event_AfterLoad()
        End If

        UpdateConnectionStats()
        Return result
    End Function

    ''' <summary>
    ''' Non-generic version of _Load that always fills the given instance. It never fires AfterLoad,
    ''' but it still sets the snapshot and clears __forceInsert.
    ''' </summary>
    Public Overloads Sub _LoadInto(prikey As Object, existing As DDbase)
        Dim result As DDbase


        result = existing
        result._ddx = Me
        _loading = True
        Dim tabl As String

        If result.__table Is Nothing Then
            tabl = "(" & result.__SQL_Select_All & ")"
        Else
            tabl = result.__table
        End If

        Dim found As Boolean = False

        Dim jst As QueryTimer = QueryTimer.Start
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        Else
            useTransaction = False
        End If
        If useTransaction Then
            BeginRead()
        End If

        Dim sql As String = String.Format("select * from {0} where {1} = @pk", tabl, result.__pkcolname)

        Dim cmd As FbCommand = SQLCommand(sql)
        cmd.Parameters.Add(New FbParameter("pk", prikey))
        Try
        Using dr As FbDataReader = cmd.ExecuteReader
            Do While dr.Read
                found = True
                Dim colmap As New Dictionary(Of String, Int32)
                For i As Int32 = 0 To dr.FieldCount - 1
                    Dim cn As String = dr.GetName(i)
                    cn = cn.ToLowerInvariant
                    colmap(cn) = i
                Next
                result._ddx = Me
                result.__LoadingMode = True
                result._FromSQLReader(dr, colmap)
                result.__LoadingMode = False
            Loop
        End Using
        Catch ex As Exception
            If useTransaction Then RollbackTransaction()
            Throw
        End Try
        If useTransaction Then
            EndRead()
        End If
        jst.StopAndLogAsSQL(sql)

        RecordTiming(sql, jst.StopMS)
        If Not found Then
            _loading = False

            Throw New DatabaseNotFoundException(String.Format("{0} #{1} not found in database", result.GetType.Name, prikey))
        End If
        result._fromDB = result._ToDictionary
        result.__forceInsert = False
        _loading = False

        UpdateConnectionStats()

    End Sub

    ''' <summary>
    ''' Builds a quoted year-month-day literal with no zero padding and no time part, so day 5 of
    ''' month 3 gives '&lt;year&gt;-3-5'.
    ''' </summary>
    Public Function date2dbdatestring(td As Date) As String
        Return String.Format("'{2}-{1}-{0}'", td.Day, td.Month, td.Year)
    End Function


    ''' <summary>
    ''' Runs "select 1 … rows 1", which yields 1 or no row. No row gives Nothing, which CInt turns
    ''' into 0, so the result is False. The table and column names are placed into the text, and
    ''' only the value is a parameter. A save bracket is used, so the call can join an open save
    ''' transaction.
    ''' </summary>
    Public Function Exists(tablename As String, colname As String, colvalue As Object) As Boolean
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        End If

        If useTransaction Then
            BeginSave()
        End If
        Dim cmd As FbCommand = SQLCommand(String.Format("select 1 from {0} where {1} = @colname rows 1", tablename, colname))
        cmd.Parameters.Add(New FbParameter("colname", colvalue))
        Dim jst As QueryTimer = QueryTimer.Start
        Dim rowcount As Integer
        Try
            rowcount = CInt(cmd.ExecuteScalar)
        Catch ex As Exception
            If useTransaction Then RollbackTransaction()
            Throw
        End Try
        jst.StopAndLogAsSQL(cmd.CommandText)
        Dim result As Boolean
        If rowcount = 1 Then
            result = True
        Else
            result = False
        End If
        If useTransaction Then
            EndSave()
        End If
        UpdateConnectionStats()
        Return result
    End Function

    ''' <summary>
    ''' Checks the table and primary key column that T's template instance reports.
    ''' </summary>
    Public Function Exists(Of T As {DDbase, New})(prikey As Object) As Boolean
        Dim t1 As T = Me.TemplateInstance(Of T)()
        Return Exists(t1.__table, t1.__pkcolname, prikey)
    End Function

    ''' <summary>
    ''' Turns an FbException into a typed database exception chosen by its Firebird error code, and
    ''' falls back to matching message text. The table name recorded is the .NET type name of ob, or
    ''' "None" together with a key of "None" when no object is given. Constraint and column names
    ''' are cut out of the message between the fixed text markers passed to ExtractUsingTemplate.
    ''' Any code that matches none of the branches returns the original exception.
    ''' </summary>
    Public Function FbExceptionConvert(exfb As FbException, ob As DDbase, Optional sql As String = "") As Exception
        Dim msg As String = exfb.Message
        Try
            AppCore.Utils.PreserveStackTrace(exfb)
        Catch ex As Exception

        End Try

        Dim tablename As String
        Dim pkvalue As Object
        If ob Is Nothing Then
            tablename = "None"
            pkvalue = "None"
        Else
            tablename = ob.GetType.ToString
            pkvalue = ob.__primarykey
        End If

        If exfb.ErrorCode = 335544558 Then
            'Operation violates CHECK constraint CONSTRAINTNAME on view or table VIEWNAME
            Dim cn As String = DatabaseException.ExtractUsingTemplate("Operation violates CHECK constraint ", "on view or table ", exfb.Message)
            Return New DatabaseConstraintException(msg, exfb, tablename, pkvalue, cn)
        ElseIf exfb.ErrorCode = 335544665 Then

            ' This branch parses the constraint name from a primary or unique key violation
            ' message.
            Dim cn As String = DatabaseException.ExtractUsingTemplate("violation of PRIMARY or UNIQUE KEY constraint """, """ on table", exfb.Message)
            Return New DatabaseConstraintException(msg, exfb, tablename, pkvalue, cn)
        ElseIf exfb.ErrorCode = 335544349 Then
            ' This branch handles the duplicate value message for a unique index and strips the
            ' quotes around the index name.
            Dim cn As String = DatabaseException.ExtractUsingTemplate("attempt to store duplicate value (visible to active transactions) in unique index """, """ ", exfb.Message)
            cn = cn.Replace("""", "")
            Return New DatabaseConstraintException(msg, exfb, tablename, pkvalue, cn)
        ElseIf exfb.ErrorCode = 335544466 Then
            'violation of FOREIGN KEY constraint "CONSTRAINTNAME" on table "TABLENAME"    Foreign key reference target does not exist <--- means referencing table contains a value that does not exist in the reference table
            'violation of FOREIGN KEY constraint "CONSTRAINTNAME" on table "TABLENAME"    Foreign key references are present for the record    
            Dim fk As String = DatabaseException.ExtractUsingTemplate("violation of FOREIGN KEY constraint """, """ on table", exfb.Message)
            ' The table name is taken from the text between " on table " and "Foreign", with its
            ' quotes removed.
            Dim tb As String = DatabaseException.ExtractUsingTemplate(" on table ", "Foreign", exfb.Message)
            tb = tb.Replace("""", "")

            Dim sqlviolation As XElement = <sql>SELECT
  I.RDB$CONSTRAINT_NAME AS fk,
  I.RDB$CONST_NAME_UQ AS fk_pk,
  RS.RDB$RELATION_NAME AS tbl_s,
  FORK.RDB$FIELD_NAME AS tbl_s_pk,
  RS2.RDB$RELATION_NAME AS tbl_t,
  FORK2.RDB$FIELD_NAME AS tbl_t_pk,
  I.RDB$DELETE_RULE as delete_rule,
  I.RDB$UPDATE_RULE as update_rule
FROM
  RDB$REF_CONSTRAINTS I
  INNER JOIN RDB$RELATION_CONSTRAINTS RS ON I.RDB$CONSTRAINT_NAME = RS.RDB$CONSTRAINT_NAME
  INNER JOIN RDB$RELATION_CONSTRAINTS RS2 ON I.RDB$CONST_NAME_UQ = RS2.RDB$CONSTRAINT_NAME
  INNER JOIN RDB$INDEX_SEGMENTS FORK2 ON RS2.RDB$INDEX_NAME = FORK2.RDB$INDEX_NAME
  INNER JOIN RDB$INDEX_SEGMENTS FORK ON RS.RDB$INDEX_NAME = FORK.RDB$INDEX_NAME
WHERE
  I.RDB$CONSTRAINT_NAME = @fkname
</sql>

            ' XML literals hold the multi-line catalogue SQL, and .Value returns its plain text.
            Dim SqlString As String = sqlviolation.Value
            Dim pk_value As String = ""
            Dim pk_col As String = ""
            Dim src_table As String = ""
            Dim fk_value As String = ""
            Dim keycol As String = ""
            Dim ref_table As String = ""
            Dim ref_col As String = ""
            Try
                ' The catalogue lookups run through the context that Main.newMelreDorContext
                ' returns, not through this context.
                Dim tempcontext As MelreDorContext = Main.newMelreDorContext(Me)
                ' First throws when the constraint isn't found. The empty Catch below absorbs
                ' that, along with any other lookup failure, and leaves the detail fields as empty
                ' strings.
                Dim first As Dictionary(Of String, Object) = tempcontext.getSQLvalues(SqlString, New With {.fkname = fk}).First
                src_table = first("tbl_s").ToString.Trim
                pk_col = first("tbl_s_pk").ToString.Trim
                ref_table = first("tbl_t").ToString.Trim
                ref_col = first("tbl_t_pk").ToString.Trim
                Dim fk_col As String = first("tbl_t_pk").ToString.Trim
                If ob IsNot Nothing Then
                    Dim obdic As Dictionary(Of String, Object) = ob._ToDictionary
                    If obdic.ContainsKey(pk_col.ToLowerInvariant) Then
                        ' When the object has values in both columns, the one from the column
                        ' named by tbl_t_pk is assigned last and is the one kept.
                        fk_value = obdic(pk_col.ToLowerInvariant)
                    End If
                    If obdic.ContainsKey(fk_col.ToLowerInvariant) Then
                        fk_value = obdic(fk_col.ToLowerInvariant)
                    End If

                    If Not String.IsNullOrEmpty(fk_value) Then
                        sqlviolation = <sql>
SELECT
lower(trim(S.RDB$FIELD_NAME)) as name
FROM RDB$INDICES I 
JOIN RDB$INDEX_SEGMENTS S ON I.RDB$INDEX_NAME=S.RDB$INDEX_NAME
JOIN RDB$RELATION_CONSTRAINTS RC ON I.RDB$INDEX_NAME=RC.RDB$INDEX_NAME  
WHERE I.RDB$RELATION_NAME=@table AND RC.RDB$CONSTRAINT_TYPE = 'PRIMARY KEY'
ORDER BY I.RDB$INDEX_NAME,S.RDB$FIELD_POSITION
                       </sql>
                        SqlString = sqlviolation.Value
                        Dim ldic = tempcontext.getSQLvalues(SqlString, New With {.table = tb})

                        If ldic.Count > 0 Then
                            first = ldic.First
                            ' Rows come ordered by index segment position, so for a composite
                            ' primary key the first key column is used.
                            keycol = first("name")
                            ' Finds the primary key of one row in the named table whose column
                            ' named by pk_col holds the offending value; ROWS 1 limits the result
                            ' to a single match.
                            SqlString = String.Format("SELECT {0} as pk FROM {1} WHERE {2} = @value ROWS 1", keycol, tb, pk_col)
                            ldic = tempcontext.getSQLvalues(SqlString, New With {.value = fk_value})
                            If ldic.Count > 0 Then
                                first = ldic.First
                                pk_value = first("pk")
                            End If
                        End If
                    End If

                End If

            Catch ex As Exception
            Finally

            End Try

            Dim dex As New DatabaseForeignKeyException(msg, exfb, tablename, pkvalue, fk, tb)
            dex.SQL = sql
            dex.RefTable = tb
            dex.RefField = keycol
            dex.RefTablePrimaryKey = pk_value
            dex.SourceTable = src_table
            dex.SourceField = pk_col
            dex.SourceFieldValue = fk_value
            dex.Ref2Table = ref_table
            dex.Ref2Field = ref_col
            ' The two messages quoted above this branch share one error code, and only the text
            ' "Foreign key reference target does not exist" tells them apart.
            dex.IsMissing = dex.Message.Contains("Foreign key reference target does not exist")
            Return dex
        ElseIf exfb.ErrorCode = 335544347 Then
            'Validation error For column DATA, value "***null***".
            Dim cn As String = DatabaseException.ExtractUsingTemplate("validation error for column ", ", value", exfb.Message)
            Return New DatabaseNullException(msg, exfb, tablename, pkvalue, cn)
        ElseIf exfb.ErrorCode = 335544510 Then
            ' These codes become DatabaseDeadlockException, with messages that separate a lock
            ' timeout from a deadlock.
            Return New DatabaseDeadlockException("Lock timeout - Concurrent data edit conflict", exfb, tablename, pkvalue)
        ElseIf exfb.ErrorCode = 335544336 Or exfb.ErrorCode = 335544345 Then
            Return New DatabaseDeadlockException("Deadlock - Concurrent data edit conflict", exfb, tablename, pkvalue)
        ElseIf exfb.ErrorCode = 335544765 Then
            Return New DatabaseReadOnlyException()

        ElseIf exfb.Message.Contains("cannot update erased record") Then
            Return New DatabaseDeadlockException("Deadlock - Concurrent edit deleted conflict", exfb, tablename, pkvalue)

        ElseIf DatabaseConnectionFailureException.IsRelevent(exfb) Then

            Return New DatabaseConnectionFailureException(exfb)
        Else
            Return exfb
        End If
    End Function

    ''' <summary>
    ''' Always throws. ob is cast to DDbase, so passing any other non-null type throws
    ''' InvalidCastException instead of the converted exception.
    ''' </summary>
    Public Sub FbExceptionConverterThrower(exfb As FbException, Optional ob As Object = Nothing, Optional sql As String = "")
        Dim ex As Exception = FbExceptionConvert(exfb, CType(ob, DDbase), sql)
        Throw ex

    End Sub

    ''' <summary>
    ''' Chooses between insert and update. __forceInsert always inserts. With no snapshot, a Nothing
    ''' key or an Int32 or Int64 key of 0 inserts, and any other key, including a string such as
    ''' "A1", updates. With a snapshot it always updates. A Nothing object or a read-only database
    ''' returns True without writing anything.
    ''' </summary>
    Public Function Save(ob As DDbase) As Boolean
        If ob Is Nothing Then Return True
        If Me.IsDatabaseReadOnly Then Return True
        ob._ddx = Me
        Try
            If ob.__forceInsert Then
                Return Me.Insert(ob)
            Else
                If ob._fromDB Is Nothing Then
                    If ob.__primarykey IsNot Nothing Then
                        If ob.__primarykey.GetType Is GetType(Int32) Or ob.__primarykey.GetType Is GetType(Int64) Then
                            If ob.__primarykey = 0 Then
                                Return Me.Insert(ob)
                            End If
                        End If

                        Return Me.Update(ob)
                    End If

                    Return Me.Insert(ob)
                Else
                    Return Me.Update(ob)
                End If
            End If
        Catch ex As FbException
            FbExceptionConverterThrower(ex, ob)
            Return False
        Catch ex As IndexOutOfRangeException
            ' An IndexOutOfRangeException from the single exception source named here counts as a
            ' successful save; any other source is rethrown.
            If ex.Source = "DevExpress.Data.v10.1" Then
                Return True
            End If
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Serialises the whole object with Json.NET's default settings.
    ''' </summary>
    Public Function asJSON(ob As DDbase) As String
        Return JsonConvert.SerializeObject(ob)
    End Function

    ''' <summary>
    ''' Returns only the columns whose value differs from the _fromDB snapshot, with keys missing
    ''' from the snapshot always kept. For a snapshot {name:"A", qty:2} and a row {name:"A", qty:3,
    ''' note:Nothing}, the result is {qty:3, note:Nothing}. When there is no snapshot, the whole row
    ''' is returned. Equal values are marked with DBNull.Value and then dropped; DBNull is used as
    ''' the marker because Nothing is itself a value that can change.
    ''' </summary>
    Public Function _update_changed_fields(ob As DDbase, row As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)
        For Each key As String In row.Keys
            Dim val As Object = row(key)
            If ob._fromDB IsNot Nothing AndAlso ob._fromDB.ContainsKey(key) Then
                If val IsNot Nothing Then
                    Try
                        ' Byte arrays are compared by content, so an equal copy of an array is not
                        ' treated as a change.
                        If val.GetType Is GetType(Byte()) Then
                            If ob._fromDB(key) Is Nothing Then
                            ElseIf (ob._fromDB(key) IsNot Nothing AndAlso CType(ob._fromDB(key), Byte()).SequenceEqual(CType(val, Byte()))) Then
                                val = DBNull.Value
                            End If
                        Else
                            If val.GetType Is GetType(Decimal) Then
                                If ob._fromDB(key) Is Nothing Then
                                ElseIf (Object.Equals(CType(ob._fromDB(key), Decimal), val)) Then
                                    val = DBNull.Value
                                End If

                            Else
                                ' Late-bound equality. When the two types can't be compared, an
                                ' InvalidCastException is caught below and the column counts as
                                ' changed.
                                If ob._fromDB(key) = val Then
                                    val = DBNull.Value
                                End If
                            End If
                        End If

                    Catch ex As InvalidCastException
                    Catch ex As Exception
                        Throw


                    End Try
                End If

            End If
            ' A column that is Nothing both now and in the snapshot is unchanged, and is dropped.
            If (ob._fromDB IsNot Nothing AndAlso ob._fromDB.ContainsKey(key) AndAlso ob._fromDB(key) Is Nothing) And val Is Nothing Then
                val = DBNull.Value
            End If

            If val IsNot DBNull.Value Then
                result(key) = val
            End If

        Next
        Return result
    End Function

    Private Function Update(ob As DDbase) As Boolean
        Dim useTransaction As Boolean = False

        If _transaction Is Nothing Then
            useTransaction = True
        End If

        If __FireEvents AndAlso Not ob.__LoadingMode Then
            ob.__fire_event_BeforeSave()

        End If

        Dim updatecols As New List(Of String)

        Dim row As Dictionary(Of String, Object) = __GetColumnData(ob)
        Dim updrow As Dictionary(Of String, Object)

        If __DatabaseStateTracking Then
            updrow = Me._update_changed_fields(ob, row)
            If ob.__LoadingMode = False AndAlso updrow.Count > 0 Then
                If __FireEvents Then
                    ob.__fire_event_ModifiedBeforeSave()
                End If

                ' ModifiedBeforeSave handlers may change fields, so the row and its changed set
                ' are worked out again before the SQL is built.
                row = __GetColumnData(ob)

                updrow = Me._update_changed_fields(ob, row)

            End If

        Else
            updrow = row
        End If

        For Each k In updrow.Keys

            updatecols.Add(String.Format("{0}=@{0}", k))
        Next

        If updatecols.Count() = 0 Then
            ob.__fire_event_AfterSave()
            Return False
        End If
        Dim sql As String

        sql = "UPDATE {0} SET {1} WHERE {2} = @pk"

        sql = String.Format(sql, ob.__table, String.Join(",", updatecols.ToArray), ob.__pkcolname)
        If useTransaction Then
            BeginSave()

        End If
        Dim jst As QueryTimer = QueryTimer.Start
        Dim cmd As FbCommand = SQLCommand(sql)
        cmd.Parameters.Add(New FbParameter("pk", ob.__primarykey))
        For Each k In updrow.Keys
            cmd.Parameters.Add(New FbParameter(k, updrow(k)))
        Next
        Try
            cmd.ExecuteNonQuery()
            If __FireEvents Then
                ' Stores the snapshot taken before this update, so RollbackTransaction can restore
                ' it and leave the change pending again.
                _objects_updated_in_transaction(ob) = ob._fromDB
            End If

        Catch ex As FbException
            If useTransaction Then
                RollbackTransaction()
            Else
                If __FireEvents Then
                    ' Inside a caller's transaction, the failed object is taken out of the
                    ' rollback map while the caller keeps the transaction.
                    _objects_updated_in_transaction.Remove(ob)
                End If
            End If
            Dim sqlcmd As String
            Try
                ' The literal SQL is only used in the error report. If building it throws, the
                ' parameterised text is used instead.
                sqlcmd = SQLCommandToSQLstring(cmd)

            Catch ex2b As Exception
                sqlcmd = cmd.CommandText

            End Try
            FbExceptionConverterThrower(ex, ob, sqlcmd)

        End Try
        If __DatabaseStateTracking Then
            ob._fromDB = Me.__GetColumnData(ob)
        End If

        If ob.__LoadingMode = False AndAlso updrow.Count > 0 Then
            _endsave_modified.Enqueue(ob)
        End If
        If __FireEvents Then
            ob.__fire_event_AfterSave()
        End If

        jst.StopAndLogAsSQL(sql)

        RecordTiming(sql, jst.StopMS)
        If useTransaction Then
            EndSave()
        End If

        UpdateConnectionStats()
        Return True
    End Function

    Private Function SQLCommandToSQLstring(cmd As FbCommand) As String
        Dim result As String = cmd.CommandText
        For Each param As FbParameter In cmd.Parameters
            result = result.Replace("@" & param.ParameterName, Object2Sql(param.Value))
        Next
        Return result
    End Function

    ''' <summary>
    ''' When False, lifecycle events are skipped and the rollback tracking lists are not filled.
    ''' </summary>
    Public Property __FireEvents As Boolean = True
    ''' <summary>
    ''' When False, Update writes every column and no _fromDB snapshot is kept after an insert or
    ''' update.
    ''' </summary>
    Public Property __DatabaseStateTracking As Boolean = True
    ''' <summary>
    ''' When True, each successful Insert appends its literal SQL and a semicolon to
    ''' __LogSQLFileName in UTF-8.
    ''' </summary>
    Public Property __LogSQLToFile As Boolean = False
    Public Property __LogSQLFileName As String = Nothing

    Private Function Insert(ob As DDbase) As Boolean

        Dim updatecols As New List(Of String)
        Dim vals As New Dictionary(Of String, Object)

        If __FireEvents AndAlso Not ob.__LoadingMode Then
            ob.__fire_event_BeforeSave()
            ob.__fire_event_ModifiedBeforeSave()
        End If

        Dim row As Dictionary(Of String, Object) = Me.__GetColumnData(ob)
        Dim val As Object
        For Each k In row.Keys
            val = row(k)
            If val IsNot Nothing Then
                vals(k) = val
                updatecols.Add(String.Format("@{0}", k))

            End If
        Next

        If vals.Count = 0 Then
            Return False
        End If


        Dim t As Type = ob.GetType

        Dim sql As String = "INSERT INTO {2} ({0}) VALUES ({1}) RETURNING {3}"

        sql = String.Format(sql, String.Join(",", vals.Keys.ToArray), String.Join(",", updatecols.ToArray), ob.__table, ob.__pkcolname)

        Dim primarykeyvalue As Object = Nothing
        Dim useTransaction As Boolean = False

        If _transaction Is Nothing Then
            useTransaction = True
        End If
        If useTransaction Then
            BeginSave()

        End If
        Dim jst As QueryTimer = QueryTimer.Start

        Dim cmd As FbCommand = SQLCommand(sql)

        For Each k In vals.Keys
            cmd.Parameters.Add(New FbParameter(k, vals(k)))
        Next

        Try
            primarykeyvalue = cmd.ExecuteScalar
            If __FireEvents Then
                _objects_inserted_in_transaction.Add(ob)
            End If

            If __LogSQLToFile = True Then
                File.AppendAllText(__LogSQLFileName, SQLCommandToSQLstring(cmd) & ";" & vbCrLf, System.Text.Encoding.UTF8)
            End If

        Catch ex As FbException
            If useTransaction Then
                RollbackTransaction()
            Else
                If __FireEvents Then
                    _objects_inserted_in_transaction.Remove(ob)
                End If
            End If
            Dim sqlcmd As String
            Try
                sqlcmd = SQLCommandToSQLstring(cmd)

            Catch ex2b As Exception
                sqlcmd = cmd.CommandText

            End Try
            FbExceptionConverterThrower(ex, ob, sqlcmd)

        End Try

        ' Property change events are suspended while the returned key is set, so assigning the key
        ' isn't reported as a user edit.
        ob.SuspendPropertyChangeEvent()
        ob.__primarykey = primarykeyvalue
        ob.ResumePropertyChangeEvent()
        ' The new key is written into the row before it becomes the snapshot, so an immediate Save
        ' finds no changes.
        row(ob.__pkcolname) = primarykeyvalue

        If __DatabaseStateTracking Then
            ob._fromDB = row
        End If

        ob.__forceInsert = False
        If __FireEvents Then
            ob.__fire_event_AfterInsert()
            ob.__fire_event_AfterSave()

            ' Unlike Update, which always queues, Insert queues the object for ModifiedAfterSave
            ' only when events are enabled.
            _endsave_modified.Enqueue(ob)
        End If

        jst.StopAndLogAsSQL(sql)

        RecordTiming(sql, jst.StopMS)

        If useTransaction Then
            EndSave()
        End If
        UpdateConnectionStats()
        Return True

    End Function

    ''' <summary>
    ''' Renders a parameter value as a SQL literal for logs and error text. Strings are wrapped in
    ''' single quotes as they are, Date values go through date2dbdatestring and lose their time
    ''' part, and everything else uses ToString.
    ''' </summary>
    Private Function Object2Sql(v As Object) As String
        If v.GetType Is GetType(String) Then
            Object2Sql = String.Format("'{0}'", v)
        ElseIf v.GetType Is GetType(Date) Or v.GetType Is GetType(DateTime) Then
            Object2Sql = date2dbdatestring(CType(v, DateTime))
        Else
            Object2Sql = v.ToString
        End If

    End Function

    ''' <summary>
    ''' Opens a read bracket. It throws while a save bracket is open, and only the outermost call
    ''' starts a transaction, a read-only one, using the nowait setting given at that level. Inner
    ''' calls only increase the counter.
    ''' </summary>
    Public Sub BeginRead(Optional nowait As Boolean = False)
        If _save_counter <> 0 Then
            Throw New Exception("Can't mix Read and Save operations on Data Context [BeginRead]")
        End If
        If _read_counter = 0 Then
            Try
                BeginReadOnlyTransaction(nowait)
            Catch ex As InvalidOperationException
                Throw

            End Try

        End If
        _read_counter += 1
    End Sub

    ''' <summary>
    ''' Each BeginRead needs exactly one EndRead. The call that brings the counter to zero commits,
    ''' which also closes the connection.
    ''' </summary>
    Public Sub EndRead()
        If _read_counter <= 0 Then
            Throw New Exception("Internal Error EndRead ReadCounter zero or below")
        End If
        _read_counter -= 1
        If _read_counter = 0 Then
            CommitTransaction()
        End If


    End Sub

    ''' <summary>
    ''' Starts a read-only, read-committed, record-version transaction. In wait mode a lock conflict
    ''' waits up to 3 seconds; in nowait mode it fails at once. A NullReferenceException or
    ''' InvalidOperationException is taken as a stale connection: the connection is reset and the
    ''' transaction started once more. A connection failure tears everything down and rethrows. Any
    ''' other error is retried only when its message reports an error reading from the connection.
    ''' </summary>
    Private Sub BeginReadOnlyTransaction(Optional nowait As Boolean = False)
        Dim topt As New FbTransactionOptions
        If nowait Then
            topt.TransactionBehavior = FbTransactionBehavior.Read Or FbTransactionBehavior.ReadCommitted Or FbTransactionBehavior.RecVersion Or FbTransactionBehavior.NoWait
        Else
            topt.TransactionBehavior = FbTransactionBehavior.Read Or FbTransactionBehavior.ReadCommitted Or FbTransactionBehavior.RecVersion Or FbTransactionBehavior.Wait
            topt.WaitTimeout = New TimeSpan(0, 0, 3)
        End If

        Try
            _transaction = Connection.BeginTransaction(topt)
        Catch ex As NullReferenceException
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            ' CloseConnection also sets _transaction to Nothing, so the retry starts on a fresh
            ' connection with no transaction.
            Me.CloseConnection()
            _transaction = Connection.BeginTransaction(topt)
        Catch ex As InvalidOperationException
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            Me.CloseConnection()
            _transaction = Connection.BeginTransaction(topt)
        Catch ex As DatabaseConnectionFailureException
            'Connection is broken
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            Me._destroy()
            Throw
        Catch ex As Exception
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            If ex.Message.Contains("Error reading data from the connection") Then
                Me.CloseConnection()
                _transaction = Connection.BeginTransaction(topt)
            Else
                Throw
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Starts a write transaction. By default it is read committed with record versions and a
    ''' 3-second lock wait. nowait without tables gives read committed that fails at once on
    ''' conflict, and nowait with tables gives a consistency-level transaction. An explicit transopt
    ''' replaces all of these. Listed tables are reserved as protected reads, with names upper-cased
    ''' to match how Firebird stores unquoted identifiers; with transopt, the reservations are added
    ''' to the caller's own object.
    ''' </summary>
    Private Sub BeginTransaction(Optional nowait As Boolean = False, Optional TablesToLock As List(Of String) = Nothing, Optional transopt As FbTransactionOptions = Nothing)
        Dim topt As New FbTransactionOptions
        If transopt Is Nothing Then
            If nowait Then
                If TablesToLock Is Nothing Then
                    topt.TransactionBehavior = FbTransactionBehavior.Write Or FbTransactionBehavior.ReadCommitted Or FbTransactionBehavior.RecVersion Or FbTransactionBehavior.NoWait
                Else
                    topt.TransactionBehavior = FbTransactionBehavior.Consistency Or FbTransactionBehavior.NoWait Or FbTransactionBehavior.Write
                End If
            Else

                topt.TransactionBehavior = FbTransactionBehavior.Write Or FbTransactionBehavior.ReadCommitted Or FbTransactionBehavior.RecVersion Or FbTransactionBehavior.Wait
                topt.WaitTimeout = New TimeSpan(0, 0, 3)

            End If
        Else
            topt = transopt
        End If
        If TablesToLock IsNot Nothing Then
            For Each t In TablesToLock
                topt.LockTables(t.ToUpperInvariant) = FbTransactionBehavior.Protected Or FbTransactionBehavior.LockRead
            Next
        End If

        Try
            _transaction = Connection.BeginTransaction(topt)
        Catch ex As NullReferenceException
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            Me.CloseConnection()
            _transaction = Connection.BeginTransaction(topt)
        Catch ex As DatabaseConnectionFailureException
            'Connection is broken
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            Me._destroy()
            Throw
        Catch ex As FbException
            AppCore.Utils.PreserveStackTrace(ex)
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            If ex.Message.Contains("Error reading data from the connection") Then
                Me.CloseConnection()
                _transaction = Connection.BeginTransaction(topt)
            Else
                ' Any other FbException is converted and thrown, with "Start Transaction" as the
                ' SQL text in the report.
                Me.FbExceptionConverterThrower(ex, Nothing, "Start Transaction")
            End If

        End Try
    End Sub

    Private Sub UpdateConnectionStats()

    End Sub


    ''' <summary>
    ''' The Finally block clears the transaction, the save counter, the rollback tracking and the
    ''' audit list even if the commit throws, so the context never keeps a finished transaction.
    ''' Closing the connection afterwards also disposes every cached command.
    ''' </summary>
    Private Sub CommitTransaction()
        If _transaction IsNot Nothing Then
            Try
                _transaction.Commit()
            Finally
                _transaction = Nothing
                _save_counter = 0
                _objects_inserted_in_transaction.Clear()
                _objects_updated_in_transaction.Clear()
                _audit_trails = Nothing
            End Try

        End If
        CloseConnection()
    End Sub

    ''' <summary>
    ''' Sets a named savepoint, "SP" when no name is given. Does nothing when no transaction is
    ''' open.
    ''' </summary>
    Public Sub Savepoint(Optional name As String = Nothing)
        If name Is Nothing Then name = "SP"
        If _transaction IsNot Nothing Then
            _transaction.Save(name)
        End If
    End Sub

    ''' <summary>
    ''' Rolls back to the named savepoint, "SP" by default, and keeps the transaction open. Does
    ''' nothing when no transaction is open.
    ''' </summary>
    Public Sub SavepointRollback(Optional name As String = Nothing)
        If name Is Nothing Then name = "SP"
        If _transaction IsNot Nothing Then
            _transaction.Rollback(name)
        End If
    End Sub

    ''' <summary>
    ''' Rolls back and ends every nested bracket at once by zeroing both counters. Errors from the
    ''' rollback call are swallowed. Objects inserted in the transaction lose their snapshot, and
    ''' their key too unless __forceInsert is set, so the next Save inserts them again. Updated
    ''' objects get their earlier snapshot back, so their changes count as pending again. The
    ''' connection is then closed.
    ''' </summary>
    Public Sub RollbackTransaction()
        If _transaction IsNot Nothing Then
            Try
                _transaction.Rollback()
            Catch ex As Exception
            Finally
                _transaction = Nothing
            End Try

        End If
        _save_counter = 0
        _read_counter = 0
        For Each ob In _objects_inserted_in_transaction

            If Not ob.__forceInsert Then

                ' The key is cleared inside loading mode, the same mode used while objects are
                ' filled from a reader.
                ob.__LoadingMode = True
                ob.__primarykey = Nothing
                ob.__LoadingMode = False

            End If
            ob._fromDB = Nothing
        Next
        _objects_inserted_in_transaction.Clear()
        For Each ob In _objects_updated_in_transaction.Keys
            ob._fromDB = _objects_updated_in_transaction(ob)
        Next
        _objects_updated_in_transaction.Clear()
        _audit_trails = Nothing
        CloseConnection()
    End Sub

    Public Function runSQL(sql As String) As Integer
        Return runSQL(sql, Nothing)
    End Function

    ''' <summary>
    ''' Executes a statement with no result set and returns ExecuteNonQuery's count of affected
    ''' rows. A read-only database returns 0 without running anything. A save bracket is opened only
    ''' when no transaction exists and is rolled back on failure.
    ''' </summary>
    Public Function runSQL(sql As String, parameters As Object) As Integer
        If Me.IsDatabaseReadOnly Then
            Return 0
        End If
        Dim Result As Integer = 0
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        End If
        If useTransaction Then
            BeginSave()
        End If

        Try
            Dim cmd As FbCommand = SQLCommand(sql, parameters)
            Dim jst As QueryTimer = QueryTimer.Start
            Result = cmd.ExecuteNonQuery()
            jst.StopAndLogAsSQL(sql)
            RecordTiming(cmd.CommandText, jst.StopMS)
        Catch ex As FbException
            If useTransaction Then
                RollbackTransaction()
            End If
            Me.FbExceptionConverterThrower(ex, Nothing, sql)

        End Try
        If useTransaction Then
            EndSave()
        End If
        Return Result


    End Function


    Public Function __GetColumnData(ob As DDbase) As Dictionary(Of String, Object)
        Return ob._ToDictionary
    End Function

    Public Sub __SetColumnData(ob As DDbase, cd As Dictionary(Of String, Object))
        ob._FromDictionary(cd, False)
    End Sub

    ''' <summary>
    ''' Copies the column values of source, read through the source context, onto destination
    ''' through this context.
    ''' </summary>
    Public Sub TransferFrom(destination As DDbase, source As Object, sourceContext As MelreDorContext)
        Dim cd As Dictionary(Of String, Object) = sourceContext.__GetColumnData(CType(source, DDbase))
        Me.__SetColumnData(destination, cd)
    End Sub


    ''' <summary>
    ''' Reads one column of the row with the given key, using the derived-table form when the type
    ''' has no __table. colname is placed into the SQL text. A missing row or a NULL value returns
    ''' Nothing.
    ''' </summary>
    Public Function getObjectSingleProp(Of T As {DDbase, New})(pkey As Object, colname As String) As Object

        Dim result As T = New T
        Dim tabl As String
        If result.__table Is Nothing Then
            tabl = "(" & result.__SQL_Select_All & ")"
        Else
            tabl = result.__table
        End If
        Return Me.getSQLvalue(String.Format("select {2} from {0} where {1} = @pk", tabl, result.__pkcolname, colname), New With {.pk = pkey})

    End Function

    Public Function getSQLvalue(sql As String) As Object Implements ISmartConfigDataProvider.getSQLvalue
        Return getSQLvalue(sql, Nothing)
    End Function


    ''' <summary>
    ''' Converts the scalar with Convert.ChangeType, so an Int64 value of 42 becomes 42 when T is
    ''' Integer. Nothing is returned for no row or NULL, and a value that doesn't fit T throws.
    ''' </summary>
    Public Function getSQLvalue(Of T As Structure)(sql As String, Optional parameters As Object = Nothing) As T?

        Dim res As Object = getSQLvalue(sql, parameters)
        If res Is Nothing Then
            Return Nothing
        End If
        Dim newres As Object = Convert.ChangeType(res, GetType(T))
        If newres Is Nothing Then
            Return Nothing
        End If
        Return CType(newres, T?)

    End Function

    ''' <summary>
    ''' Without parameters the cached command is used as it is; otherwise the reflection-based
    ''' overload binds the values.
    ''' </summary>
    Public Function getSQLvalue(sql As String, parameters As Object) As Object
        Dim cmd As FbCommand
        If parameters Is Nothing Then
            cmd = Me.SQLCommand(sql)
        Else
            cmd = Me.SQLCommand(sql, parameters)

        End If

        Return getSQLvalue(cmd)


    End Function

    ''' <summary>
    ''' Runs ExecuteScalar inside a save bracket, not a read bracket, so statements with side
    ''' effects such as gen_id can run and the call can join an open save transaction. It returns
    ''' the first column of the first row, and both no row and NULL come back as Nothing.
    ''' </summary>
    Public Function getSQLvalue(cmd As FbCommand) As Object
        Dim useTransaction As Boolean = False
        If _transaction Is Nothing Then
            useTransaction = True
        End If
        If useTransaction Then
            BeginSave()
        End If
        Dim result As Object
        Try
            cmd.Transaction = _transaction
            Dim jst As QueryTimer = QueryTimer.Start
            result = cmd.ExecuteScalar
            jst.StopAndLogAsSQL(cmd.CommandText)
            RecordTiming(cmd.CommandText, jst.StopMS)
        Catch ex As FbException
            If useTransaction Then
                RollbackTransaction()
            End If
            FbExceptionConverterThrower(ex, Nothing)
            Return Nothing
        End Try
        If useTransaction Then
            EndSave()
        End If
        UpdateConnectionStats()
        If result Is DBNull.Value Then
            result = Nothing
        End If
        Return result

    End Function

    ''' <summary>
    ''' Nothing passes through unchanged; any other value is converted with CLng, which throws when
    ''' the value can't be converted.
    ''' </summary>
    Public Function getSQLvalueLong(sql As String, Optional parameters As Object = Nothing) As Long?
        Dim result = getSQLvalue(sql, parameters)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CLng(result)
        End If
    End Function

    Public Function getSQLvalueDecimal(sql As String) As Decimal?
        Dim result = getSQLvalue(sql)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CDec(result)
        End If
    End Function

    Public Function getSQLvalueDecimal(sql As String, parameters As Object) As Decimal?
        Dim result = getSQLvalue(sql, parameters)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CDec(result)
        End If
    End Function

    Public Function getSQLvalueDate(sql As String) As DateTime?
        Dim result = getSQLvalue(sql)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CDate(result)
        End If
    End Function

    Public Function getSQLvalueDate(sql As String, parameters As Object) As DateTime?
        Dim result = getSQLvalue(sql, parameters)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CDate(result)
        End If
    End Function

    ''' <summary>
    ''' CInt throws OverflowException for values outside the Int32 range, such as 3000000000.
    ''' </summary>
    Public Function getSQLvalueInt(sql As String) As Int32?
        Dim result = getSQLvalue(sql)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CInt(result)
        End If
    End Function

    Public Function getSQLvalueInt(sql As String, parameters As Object) As Int32?
        Dim result = getSQLvalue(sql, parameters)
        If result Is Nothing Then
            Return Nothing
        Else
            Return CInt(result)
        End If
    End Function

    ''' <summary>
    ''' gen_id with step 1 advances the named generator and returns its new value; the name is
    ''' placed directly into the SQL. The Int64 result is narrowed to Int32, so values above
    ''' Int32.MaxValue throw.
    ''' </summary>
    Public Function getNextGeneratorValue(gen As String) As Int32
        Return CType(Me.getSQLvalueLong(String.Concat("select gen_id(", gen, ",1) FROM RDB$DATABASE"), Nothing), Int32)
    End Function
    ''' <summary>
    ''' A step of 0 reads the generator's current value without changing it.
    ''' </summary>
    Public Function getCurrentGeneratorValue(gen As String) As Int32
        Return CType(Me.getSQLvalueLong(String.Concat("select gen_id(", gen, ",0) FROM RDB$DATABASE"), Nothing), Int32)
    End Function

    ''' <summary>
    ''' The description is the module and document number separated by a space, so "INV" and 12 give
    ''' "INV 12".
    ''' </summary>
    Public Function getAuditNo(modu As String, docrefno As Int32) As Int64
        Dim desc As String = String.Format("{0} {1}", modu, docrefno)
        Return getAuditNo(desc)
    End Function

    ''' <summary>
    ''' Loads the audit row by its number, sets the status and saves it. Save opens its own bracket
    ''' when no transaction is open.
    ''' </summary>
    Public Sub setAuditNoStatus(auditno As Int64, status As String)
        Dim rec As Common.C_Audit_Trail = Me.Load(Of Common.C_Audit_Trail)(auditno)
        rec.status = status
        Me.Save(rec)
    End Sub


    ''' <summary>
    ''' Needs an open transaction. It takes the next C_AUDITNO generator value and inserts a Pending
    ''' audit row straight away, using __forceInsert. It keeps the row in _audit_trails so the
    ''' outermost EndSave marks every row Complete before committing. A rollback discards the rows,
    ''' but generator steps are not undone by a Firebird rollback, so audit numbers can have gaps.
    ''' </summary>
    Public Function getAuditNo(Optional description As String = Nothing) As Int64
        If _transaction Is Nothing Then
            Throw New Exception("Can't obtain an auditno outside transaction, use BeginSave/EndSave")
        End If
        If _audit_trails Is Nothing Then
            _audit_trails = New MelreDorBindingList(Of Common.C_Audit_Trail)
        End If
        Dim result As Int64 = getNextGeneratorValue("C_AUDITNO")
        Dim rec As New Common.C_Audit_Trail
        rec.__forceInsert = True
        rec.auditno = CInt(result)
        rec.status = "Pending"
        rec.description = description

        _audit_trails.Add(rec)
        Me._audit_trails.Save(Me)
        Return result
    End Function

    ''' <summary>
    ''' Opens or joins a save bracket and throws while a read bracket is open. final=True is allowed
    ''' only at the outermost level. Only the outermost call starts the write transaction, using
    ''' nowait, TablesToLock and transopt, and resets the audit list, the rollback tracking and the
    ''' event queues. Inner calls only increase the counter and ignore their options.
    ''' </summary>
    Public Sub BeginSave(Optional final As Boolean = False, Optional nowait As Boolean = False, Optional TablesToLock As List(Of String) = Nothing, Optional transopt As FbTransactionOptions = Nothing)
        If _read_counter <> 0 Then
            Throw New Exception("Can't mix Read and Save operations on Data Context [BeginSave]")
        End If
        If _save_counter < 0 Then
            Throw New Exception("Internal Error BeginSave SaveCounter below zero")
        End If
        If final AndAlso _save_counter <> 0 Then
            Throw New Exception("Internal Error: BeginSave without final=False can't be nested!")
        End If
        If _save_counter = 0 Then
            Me.BeginTransaction(nowait, TablesToLock, transopt)
            _audit_trails = Nothing
            _objects_inserted_in_transaction.Clear()
            _objects_updated_in_transaction.Clear()
            _endsave_modified = New ConcurrentQueue(Of DDbase)
            _endsave_deleted = New ConcurrentQueue(Of DDbase)
        End If
        _save_counter += 1
    End Sub

    ''' <summary>
    ''' Clears the connection pools of the Firebird client for the whole process, not just this
    ''' context's connection.
    ''' </summary>
    Public Shared Sub CleanConnectionPools()
        FbConnection.ClearAllPools()
    End Sub

    ''' <summary>
    ''' Closes one save bracket, so two nested BeginSave calls need two EndSave calls before
    ''' anything commits. At zero, the audit rows are marked Complete and saved while _transaction
    ''' is still set, so they join the same transaction. Then the tracking lists are cleared, the
    ''' commit runs and the deferred ModifiedAfterSave and AfterDelete events fire. Saves made by
    ''' those handlers start a new transaction.
    ''' </summary>
    Public Sub EndSave(Optional final As Boolean = False)
        If _save_counter <= 0 Then
            Throw New Exception("Internal Error EndSave SaveCounter zero or below / Transaction took too long")
        End If
        _save_counter -= 1
        If final And _save_counter > 0 Then
            ' The counter has already been decremented when this throws, so the bracket is closed
            ' even though the call fails.
            Throw New Exception("NotFinalSave")
        End If
        If _save_counter = 0 Then

            If _audit_trails IsNot Nothing Then

                For Each at In _audit_trails
                    at.status = "Complete"
                Next
                _audit_trails.Save(Me)

            End If
            _objects_inserted_in_transaction.Clear()
            _objects_updated_in_transaction.Clear()
            CommitTransaction()
            _audit_trails = Nothing
            Dim dd As DDbase = Nothing
            dd = Nothing
            Do While _endsave_modified.TryDequeue(dd)
                If dd IsNot Nothing Then
                    dd.__fire_event_ModifiedAfterSave()
                End If
            Loop
            dd = Nothing
            Do While _endsave_deleted.TryDequeue(dd)
                If dd IsNot Nothing Then
                    dd.__fire_event_AfterDelete()
                End If
            Loop


        End If
    End Sub


    ''' <summary>
    ''' Deletes the object's row when it is believed to exist: it has a snapshot, or it has a key
    ''' that is non-numeric or not 0. A key of 0 or Nothing sends no SQL. BeforeDelete always fires
    ''' first, and __Deleted is always set at the end. AfterDelete fires only after the transaction
    ''' commits, through the deleted queue.
    ''' </summary>
    Public Sub Delete(ob As DDbase)
        Dim recordexists As Boolean = False

        ob.__fire_event_BeforeDelete()

        If ob._fromDB Is Nothing Then
            If ob.__primarykey IsNot Nothing AndAlso (Not IsNumeric(ob.__primarykey) OrElse ob.__primarykey <> 0) Then
                recordexists = True

            Else
                recordexists = False

            End If
        Else
            recordexists = True
        End If
        If recordexists Then
            Dim useTransaction As Boolean = False
            If _transaction Is Nothing Then
                useTransaction = True
            End If
            If useTransaction Then
                BeginSave()

            End If

            Dim jst As QueryTimer = QueryTimer.Start
            Dim sql As String = String.Format("delete from {0} where {1} = @pk", ob.__table, ob.__pkcolname)
            Dim cmd As FbCommand = SQLCommand(sql)
            cmd.Parameters.Add(New FbParameter("pk", ob.__primarykey))
            Try
                cmd.ExecuteNonQuery()
            Catch ex As FbException
                If useTransaction Then
                    RollbackTransaction()
                End If
                FbExceptionConverterThrower(ex, ob, cmd.CommandText)

            End Try
            _endsave_deleted.Enqueue(ob)

            jst.StopAndLogAsSQL(sql)

            RecordTiming(sql, jst.StopMS)

            If useTransaction Then
                EndSave()
            End If
        End If

        'fire after delete event when transaction completes
        ob.__Deleted = True
    End Sub

    ''' <summary>
    ''' True as soon as any object in the list reports a change.
    ''' </summary>
    Public Function HasChanged(Of T As {DDbase, New})(oblist As MelreDorBindingList(Of T)) As Boolean
        For Each ob In oblist
            If Me.HasChanged(ob) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same as the overload above, for detail binding lists.
    ''' </summary>
    Public Function HasChanged(Of Tmaster As {DDbase}, Tdetail As {DDbase, IDetailObject(Of Tmaster), New})(oblist As MelreDorDetailBindingList(Of Tmaster, Tdetail)) As Boolean
        For Each ob In oblist
            If Me.HasChanged(ob) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reports True when any column differs from the snapshot. Without a snapshot, the whole row
    ''' counts as changed, so any object with at least one column reports True. A Nothing key or an
    ''' Int32 or Int64 key of 0 also reports True. Otherwise it recurses into each element of every
    ''' property whose type implements IBindingList. Any exception during the walk, for example an
    ''' element that isn't a DDbase, also reports True.
    ''' </summary>
    Public Function HasChanged(ob As DDbase) As Boolean
        'Compare row with database row
        Dim row As Dictionary(Of String, Object) = Me.__GetColumnData(ob)

        Dim updrow As Dictionary(Of String, Object) = Me._update_changed_fields(ob, row)
        If updrow.Count > 0 Then
            Return True
        End If

        updrow = Me._update_changed_fields(ob, Me.__GetColumnData(ob))
        Dim objectsdone As New List(Of Object)
        objectsdone.Add(ob)


        If ob.__primarykey Is Nothing Then
            Return True
        Else
            If ob.__primarykey.GetType Is GetType(Int32) Or ob.__primarykey.GetType Is GetType(Int64) Then
                If ob.__primarykey = 0 Then
                    Return True
                End If
            End If
        End If

        Try
            'Try properties that are binding lists
            Dim t As Type = ob.GetType
            Dim isbindinglist As Boolean
            For Each prop As System.Reflection.PropertyInfo In ob.GetType.GetProperties
                isbindinglist = GetType(IBindingList).IsAssignableFrom(prop.PropertyType)
                If isbindinglist Then
                    Dim bl As IBindingList = CType(prop.GetValue(ob, Nothing), IBindingList)
                    If bl IsNot Nothing Then
                        For Each bob In CType(bl, IEnumerable)

                            ' objectsdone is local to this call, so each element is checked at
                            ' most once per property walk of this object.
                            If objectsdone.Contains(bob) Then
                                Continue For
                            End If

                            objectsdone.Add(bob)
                            If Me.HasChanged(CType(bob, DDbase)) Then
                                Return True
                            End If
                        Next
                    End If
                End If


            Next
        Catch ex As Exception
            Return True

        Finally

        End Try

        Return False


    End Function


End Class
