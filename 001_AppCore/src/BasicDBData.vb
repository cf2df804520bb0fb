' Wraps a Firebird connection and an optional explicit transaction behind helpers that run SQL
' text, bind parameters by name from a dictionary or an object's properties, and return rows,
' single values or column descriptions. Each query helper checks the shared _transaction field.
' When none is open, it begins its own transaction, runs the command, then commits or rolls back.
' Both commit and rollback end by closing and discarding the connection, so the next call reopens
' it. When a transaction was opened with BeginTransaction or passed into the constructor, commands
' join it and stay on one connection until CommitTransaction or RollbackTransaction.
' DatabaseConnectionInfo carries the connection string used to build instances.
Imports FirebirdSql.Data.FirebirdClient
Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Holds only a connection string; builders are parsed from it on demand, so changes made to a
''' returned builder are not stored back.
''' </summary>
Public Class DatabaseConnectionInfo

    Public Property ConnectionString As String

    Sub New()

    End Sub

    Sub New(csb As FbConnectionStringBuilder)
        ConnectionString = csb.ToString
    End Sub

    ''' <summary>
    ''' Parses ConnectionString into a fresh builder on each call. Pooling is overridden only when a
    ''' value is passed, so Nothing keeps whatever the string says.
    ''' </summary>
    Function GetConnectionStringBuilder(Optional pooling As Boolean? = Nothing) As FbConnectionStringBuilder
        Dim r = New FbConnectionStringBuilder(ConnectionString)
        If pooling IsNot Nothing Then
            r.Pooling = pooling.Value
        End If
        Return r
    End Function

    ''' <summary>
    ''' Returns a new instance pointing at another database file with every other setting kept; this
    ''' instance's string stays unchanged.
    ''' </summary>
    Function WithDatabase(dbfn As String) As DatabaseConnectionInfo
        Dim r As DatabaseConnectionInfo
        Dim csb = GetConnectionStringBuilder()
        csb.Database = dbfn
        r = New DatabaseConnectionInfo
        r.ConnectionString = csb.ToString
        Return r
    End Function

End Class

Public Class BasicDBData
    Implements IDisposable

    ''' <summary>
    ''' Created lazily by the Connection property and set back to Nothing by CloseConnection, so
    ''' Nothing here means the next access builds and opens a new connection.
    ''' </summary>
    Private _connection As FbConnection
    ''' <summary>
    ''' Non-Nothing while an explicit or internal transaction is open; every query helper reads it
    ''' to decide whether to run its own begin/commit cycle.
    ''' </summary>
    Private _transaction As FbTransaction
    Private _connection_string As String

    Sub New(dci As DatabaseConnectionInfo)
        _connection_string = dci.ConnectionString
    End Sub

    Sub New(constr As String)
        _connection_string = constr
    End Sub

    ''' <summary>
    ''' Adopts a caller's connection and transaction, so commands join that transaction and the
    ''' helpers do not commit on their own. Calling CommitTransaction, RollbackTransaction or
    ''' Dispose still ends that transaction and closes that connection.
    ''' </summary>
    Sub New(existingC As FbConnection, existingT As FbTransaction)
        _connection = existingC
        _transaction = existingT
    End Sub

    ''' <summary>
    ''' Shares only the connection string, so the copy opens its own connection and sees none of
    ''' this instance's open transaction.
    ''' </summary>
    Function Clone() As BasicDBData
        Return New BasicDBData(_connection_string)
    End Function

    ''' <summary>
    ''' Returns the cached connection, building it on first use and opening it if closed. Open is
    ''' retried once after 100 ms, unless the error mentions shutdown or carries SQLSTATE 08006;
    ''' those are rethrown at once. A Broken connection is closed and reopened, and a failed retry
    ''' propagates its exception.
    ''' </summary>
    Public ReadOnly Property Connection As FbConnection
        Get
            If _connection Is Nothing Then
                ' Construction that throws IndexOutOfRangeException is tried once more with the
                ' same string.
                Try
                    _connection = New FirebirdSql.Data.FirebirdClient.FbConnection(_connection_string)
                Catch ex As System.IndexOutOfRangeException
                    _connection = New FirebirdSql.Data.FirebirdClient.FbConnection(_connection_string)
                End Try
            End If
            If _connection.State = ConnectionState.Closed Then
                Try
                    _connection.Open()
                Catch cex As FbException
                    If cex.Message.Contains("shutdown") Or cex.SQLSTATE = "08006" Then
                        Throw
                    End If
                    System.Threading.Thread.Sleep(100)
                    _connection.Open()
                End Try
            ElseIf _connection.State = ConnectionState.Broken Then
                _connection.Close()
                _connection.Open()
            End If

            Return _connection
        End Get
    End Property

    ''' <summary>
    ''' Creating the command goes through Connection, which opens it, and picks up whatever
    ''' transaction is current at that moment; the runners reassign Transaction just before
    ''' executing.
    ''' </summary>
    Private Function SQLCommand(sql As String) As FbCommand
        Dim c As FbCommand
        c = Connection.CreateCommand
        c.CommandType = CommandType.Text
        c.CommandText = sql
        c.Transaction = _transaction
        Return c
    End Function

    Private Function SQLCommand(sql As String, parameters As Object) As FbCommand
        Dim c = SQLCommand(sql)

        If Not parameters Is Nothing Then

            ' Only an exact Dictionary(Of String, Object) takes this branch; any other object,
            ' including other dictionary types, is read through its public properties.
            If parameters.GetType Is GetType(Dictionary(Of String, Object)) Then

                Dim prs = DirectCast(parameters, Dictionary(Of String, Object))

                For Each kvp As KeyValuePair(Of String, Object) In prs

                    If sql.ToLower.Contains(String.Format("@{0}", kvp.Key.ToLower)) Then
                        c.Parameters.Add(kvp.Key, kvp.Value)
                    End If

                Next

            Else
                ' Anonymous objects such as New With {.id = 5} fit here, since their members are
                ' public properties.
                For Each pr As PropertyInfo In parameters.GetType.GetProperties
                    If sql.ToLower.Contains(String.Format("@{0}", pr.Name.ToLower)) Then
                        c.Parameters.Add(pr.Name, pr.GetValue(parameters, Nothing))
                    End If
                Next
            End If
        End If

        Return c
    End Function


    Public Sub runSQL(sql As String, Optional parameters As Object = Nothing)
        runSQL(SQLCommand(sql, parameters))
    End Sub

    ''' <summary>
    ''' Without an open transaction, the statement runs in its own one: begun here, committed on
    ''' success, rolled back on an FbException, with the connection closed either way.
    ''' </summary>
    Private Sub runSQL(cmd As FbCommand)
        Dim doInternalTrans = False
        If _transaction Is Nothing Then
            doInternalTrans = True
        End If
        If doInternalTrans Then
            BeginTransaction()
            ' BeginTransaction may have replaced the connection while recovering from an error, so
            ' the command is moved onto the connection the transaction belongs to.
            cmd.Connection = _connection
        End If
        cmd.Transaction = _transaction
        Try
            cmd.ExecuteNonQuery()
        Catch fbex As FbException
            If doInternalTrans Then
                RollbackTransaction()
            End If
            ' The converter always rethrows, so the caller sees the original FbException.
            FbExceptionConverterThrower(fbex, Nothing)
            Return
        End Try
        If doInternalTrans Then
            CommitTransaction()
        End If
    End Sub

    Public Function getSQLvalues(sql As String) As List(Of Dictionary(Of String, Object))
        Return getSQLvalues(SQLCommand(sql, Nothing))
    End Function

    Public Function getSQLvalues(sql As String, parameters As Object) As List(Of Dictionary(Of String, Object))
        Return getSQLvalues(SQLCommand(sql, parameters))
    End Function

    ''' <summary>
    ''' Each row becomes a dictionary keyed by the lower-cased column name, with DBNull turned into
    ''' Nothing; no rows gives an empty list. If two columns share a name after lower-casing, the
    ''' later column's value is kept.
    ''' </summary>
    Public Function getSQLvalues(cmd As FbCommand) As List(Of Dictionary(Of String, Object))
        Dim doInternalTrans = False
        If _transaction Is Nothing Then
            doInternalTrans = True
        End If
        Dim res = New List(Of Dictionary(Of String, Object))
        If doInternalTrans Then
            BeginTransaction()
            cmd.Connection = _connection
        End If
        cmd.Transaction = _transaction
        Try
            Using r = cmd.ExecuteReader
                Dim row As Dictionary(Of String, Object)
                Dim v As Object
                Dim k As String
                While r.Read
                    row = New Dictionary(Of String, Object)
                    For fld = 0 To r.FieldCount - 1
                        k = r.GetName(fld)
                        k = k.ToLowerInvariant
                        v = r.GetValue(fld)
                        If IsDBNull(v) Then
                            v = Nothing
                        End If
                        row.Item(k) = v
                    Next
                    res.Add(row)
                End While
            End Using
        Catch fbex As FbException
            If doInternalTrans Then
                RollbackTransaction()
            End If
            FbExceptionConverterThrower(fbex, Nothing)
            Return Nothing
        End Try
        If doInternalTrans Then
            CommitTransaction()
        End If
        Return res
    End Function


    ''' <summary>
    ''' Unwraps Nullable so that Integer? converts to Integer first; e.g. a BIGINT 5 arriving as
    ''' Int64 becomes Integer 5. A Nothing result (no row, or NULL) returns the default of T, which
    ''' is 0 for Integer and Nothing for Integer?.
    ''' </summary>
    Public Function getSQLvalue(Of T)(sql As String, Optional parameters As Object = Nothing) As T
        Dim sres = getSQLvalue(sql, parameters)
        If sres Is Nothing Then
            Return Nothing
        End If
        Dim tp As Type = GetType(T)
        tp = If(Nullable.GetUnderlyingType(tp), tp)
        Return CType(Convert.ChangeType(sres, tp), T)
    End Function

    Public Function getSQLvalue(sql As String, Optional parameters As Object = Nothing) As Object
        Dim cmd As FbCommand
        If parameters Is Nothing Then
            cmd = SQLCommand(sql)
        Else
            cmd = SQLCommand(sql, parameters)
        End If
        Return getSQLvalue(cmd)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row; an empty result or a NULL value gives Nothing.
    ''' Timing is logged only when the query succeeds.
    ''' </summary>
    Public Function getSQLvalue(cmd As FbCommand) As Object
        Dim res As Object
        Dim doInternalTrans = False
        If _transaction Is Nothing Then
            doInternalTrans = True
        End If
        If doInternalTrans Then
            BeginTransaction()
            cmd.Connection = _connection
        End If

        Try
            cmd.Transaction = _transaction
            Dim t As QueryTimer = QueryTimer.Start
            res = cmd.ExecuteScalar
            t.StopAndLogAsSQL(cmd.CommandText)
        Catch fbex As FbException
            If doInternalTrans Then
                RollbackTransaction()
            End If
            FbExceptionConverterThrower(fbex, Nothing)
            Return Nothing
        End Try
        If doInternalTrans Then
            CommitTransaction()
        End If
        If res Is DBNull.Value Then res = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Any nonzero count of rows where colname equals colvalue gives True; a NULL colvalue never
    ''' matches under SQL equality, so it yields False. Table and column names are formatted into
    ''' the text and must be valid identifiers; only the value is a parameter.
    ''' </summary>
    Function Exists(tablename As String, colname As String, colvalue As Object) As Boolean
        Dim res As Boolean
        Dim doInternalTrans = False
        If _transaction Is Nothing Then
            doInternalTrans = True
        End If

        ' The command is created after the transaction begins, so it already uses the new
        ' connection and transaction.
        If doInternalTrans Then
            BeginTransaction()
        End If
        Dim cmd As FbCommand
        cmd = SQLCommand(String.Format("select count({1}) from {0} where {1} = @colname rows 1", tablename, colname))
        cmd.Parameters.Add(New FbParameter("colname", colvalue))
        Dim t As QueryTimer = QueryTimer.Start
        Dim res_num As Integer
        Try
            res_num = CInt(cmd.ExecuteScalar)
        Catch
            If doInternalTrans Then
                RollbackTransaction()
            End If
            Throw
        End Try
        t.StopAndLogAsSQL(cmd.CommandText)

        If res_num = 0 Then
            res = False
        Else
            res = True
        End If


        If doInternalTrans Then
            CommitTransaction()
        End If

        Return res
    End Function

    ''' <summary>
    ''' Errors from Rollback are swallowed. The reference is cleared and the connection closed in
    ''' all cases, even when no transaction was open.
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
        CloseConnection()
    End Sub

    ''' <summary>
    ''' Defaults to a read-committed, record-version, read-write transaction that waits up to 9
    ''' seconds on lock conflicts, or fails at once when nowait is True. A supplied transopt
    ''' replaces these defaults entirely, but TablesToLock entries are still added to that object.
    ''' </summary>
    Public Sub BeginTransaction(Optional nowait As Boolean = False, Optional TablesToLock As List(Of String) = Nothing, Optional transopt As FbTransactionOptions = Nothing)
        Dim bt As FbTransactionOptions = New FbTransactionOptions
        If transopt Is Nothing Then
            If nowait Then
                bt.TransactionBehavior = FbTransactionBehavior.Write Or FbTransactionBehavior.NoWait Or FbTransactionBehavior.ReadCommitted Or FbTransactionBehavior.RecVersion

            Else
                bt.TransactionBehavior = FbTransactionBehavior.Write Or FbTransactionBehavior.Wait Or FbTransactionBehavior.ReadCommitted Or FbTransactionBehavior.RecVersion
                bt.WaitTimeout = New TimeSpan(0, 0, 9)
            End If
        Else
            bt = transopt
        End If

        If TablesToLock IsNot Nothing Then
            For Each s As String In TablesToLock
                ' Each listed table is reserved with protected read access for the life of the
                ' transaction.
                bt.LockTables.Item(s) = FbTransactionBehavior.LockRead Or FbTransactionBehavior.Protected
            Next
        End If

        Try
            _transaction = Connection.BeginTransaction(bt)
        Catch exu As NullReferenceException
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            CloseConnection()
            _transaction = Connection.BeginTransaction(bt)
        Catch ex As Exception
            If _transaction IsNot Nothing Then
                _transaction.Dispose()
                _transaction = Nothing
            End If
            If ex.Message.Contains("Error reading data from the connection") Then
                CloseConnection()
                _transaction = Connection.BeginTransaction(bt)
            ElseIf TypeOf ex Is FbException Then
                FbExceptionConverterThrower(DirectCast(ex, FbException), Nothing, "Start Transaction")
            Else
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' If Commit throws, the reference is still cleared but the exception propagates before
    ''' CloseConnection runs, leaving the connection cached.
    ''' </summary>
    Public Sub CommitTransaction()
        If _transaction IsNot Nothing Then
            Try
                _transaction.Commit()
            Finally
                _transaction = Nothing
            End Try
        End If
        CloseConnection()
    End Sub

    ''' <summary>
    ''' The field is cleared even if Close or Dispose throws, so the next Connection access starts
    ''' from scratch.
    ''' </summary>
    Private Sub CloseConnection()
        Try
            If _connection IsNot Nothing Then
                _connection.Close()
            End If
            If _connection IsNot Nothing Then
                _connection.Dispose()
            End If
        Finally
            _connection = Nothing
        End Try
    End Sub


    Public Sub FbExceptionConverterThrower(exfb As FbException, ob As Object, Optional sql As String = "")
        Throw exfb
    End Sub


    ''' <summary>
    ''' A database lacking the core_db table or column is taken as version 2. A zero or NULL value
    ''' (NULL converts to 0) raises an exception.
    ''' </summary>
    Function GetMayorDatabaseVersion() As Integer
        Dim i As Integer = 0
        Try
            i = getSQLvalue(Of Integer)("select version_mayor from core_db", Nothing)
        Catch ex As Exception
            If ex.Message.Contains("Table unknown") OrElse ex.Message.Contains("Column unknown") Then
                i = 2
            Else
                Throw
            End If
        End Try
        If i = 0 Then
            Throw New Exception("Database Mayor Version Could Not Be Determined")
        End If
        Return i
    End Function


    ''' <summary>
    ''' Runs the query only to read its schema table, building an unnamed table description with one
    ''' column per result column. A column from a table known to DataSchema.ddSync reuses that
    ''' column's declared type; otherwise the CLR type is mapped. NotNull is set to the inverse of
    ''' AllowDBNull.
    ''' </summary>
    Public Function getSQLdescription(sql As String, parameters As Object) As DataSchema.ddTable
        Dim cmd = SQLCommand(sql, parameters)
        Dim doInternalTrans = False
        If _transaction Is Nothing Then
            doInternalTrans = True
        End If
        Dim tab = New DataSchema.ddTable("")
        If doInternalTrans Then
            BeginTransaction()
            cmd.Connection = _connection
        End If
        cmd.Transaction = _transaction
        Try
            Using r = cmd.ExecuteReader
                Dim s As DataSchema.ddSync = New DataSchema.ddSync
                Dim schtable As DataTable = r.GetSchemaTable
                Dim coln As String
                Dim basecolName As String
                Dim basetable As String
                Dim colt As Type
                Dim colnotnull As Boolean
                Dim coltdd As DataSchema.ddTypes
                Dim realtable As DataSchema.ddTable
                Dim realcol As DataSchema.ddColumn
                For Each row As DataRow In schtable.Rows
                    coln = CStr(row("ColumnName"))
                    colt = CType(row("DataType"), Type)
                    colnotnull = CBool(row("AllowDBNull"))
                    basetable = CStr(row("BaseTableName"))
                    basecolName = CStr(row("BaseColumnName"))
                    realtable = s.GetTableByName(basetable)
                    coltdd = DataSchema.Utils.TypeMapDataTypeToDDtype(colt)
                    Dim c As DataSchema.ddColumn
                    If realtable IsNot Nothing Then
                        realcol = realtable.getColByName(basecolName)
                        c = tab.Column(coln, realcol._type)
                    Else
                        c = tab.Column(coln, coltdd)
                    End If
                    c.NotNull = Not colnotnull

                Next
            End Using
        Catch fbex As FbException
            If doInternalTrans Then
                RollbackTransaction()
            End If
            FbExceptionConverterThrower(fbex, Nothing)
            Return Nothing
        End Try
        If doInternalTrans Then
            CommitTransaction()
        End If
        Return tab
    End Function


    ''' <summary>
    ''' Takes the value under each row's first key and casts it with CType. Keys are lower-cased, so
    ''' duplicate names keep one entry, and a NULL becomes Nothing, which CType turns into 0 for
    ''' Integer.
    ''' </summary>
    Function getSQLScalarValues(Of T)(sql As String, Optional parameters As Object = Nothing) As List(Of T)
        Dim cmd = SQLCommand(sql, parameters)
        Dim lv = getSQLvalues(cmd)
        Dim res = New List(Of T)
        For Each d In lv
            res.Add(CType(d.Item(d.Keys(0)), T))
        Next
        Return res
    End Function

    ''' <summary>
    ''' Also True when the instance was built with an existing transaction.
    ''' </summary>
    Public ReadOnly Property IsTransactionActive As Boolean
        Get
            Return _transaction IsNot Nothing
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' An active transaction is rolled back, so uncommitted work is lost; otherwise the connection
    ''' is closed. Errors are swallowed, and only the first call does anything.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    If IsTransactionActive Then
                        RollbackTransaction()
                    Else
                        CloseConnection()
                    End If
                Catch ex As Exception

                End Try
            End If

            Me.disposedValue = True
        End If
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
