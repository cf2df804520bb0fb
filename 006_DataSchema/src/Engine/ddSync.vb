Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Services

''' <summary>
''' The schema engine: the table definitions of this assembly, and the database they describe.
''' New() gives the definitions only; New(name, connection) also works on that database.
''' ExecuteSQL and the other statements run in the transaction opened by BeginTransaction, or
''' commit on their own when none is open.
''' </summary>
Public Class ddSync
    Public Event Progress(perc As Integer, msg As String)

    ''' <summary>
    ''' Upgrade steps whose data a new database also needs (it is stamped with the current
    ''' version, so no step replays there): 20 fills CORE_INTRANGE, 354/356 the CORE_SEQ_START rows.
    ''' </summary>
    Private Shared ReadOnly NewDatabaseDataSteps As Integer() = {20, 354, 356}

    Private Shared _definitions As List(Of ddTable)

    Private ReadOnly _name As String
    Private ReadOnly _csb As FbConnectionStringBuilder
    Private _connection As FbConnection
    Private _transaction As FbTransaction

    Public Sub New()
    End Sub

    Public Sub New(name As String, csb As FbConnectionStringBuilder)
        _name = name
        _csb = New FbConnectionStringBuilder(csb.ToString) With {.Pooling = False}
    End Sub

    Public Sub SetProgress(perc As Integer, msg As String)
        RaiseEvent Progress(perc, msg)
    End Sub

#Region "Definitions"

    ''' <summary>
    ''' Every table defined in this assembly (each IDataDictionary class), by table name.
    ''' </summary>
    Public ReadOnly Property Tables As List(Of ddTable)
        Get
            If _definitions Is Nothing Then
                Dim lst As New List(Of ddTable)
                For Each t In GetType(ddSync).Assembly.GetTypes()
                    If t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(IDataDictionary).IsAssignableFrom(t) Then
                        lst.Add(CType(Activator.CreateInstance(t), IDataDictionary).schema())
                    End If
                Next
                _definitions = lst.OrderBy(Function(x) x.tblname.ToUpperInvariant).ToList
            End If
            Return _definitions
        End Get
    End Property

    Public Function GetTableByName(name As String) As ddTable
        Return Tables.FirstOrDefault(Function(t) String.Equals(t.tblname, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Upgrade steps (classes dbversion&lt;N&gt;) by version number.
    ''' </summary>
    Private Shared Function FindSteps() As SortedDictionary(Of Integer, Type)
        Dim steps As New SortedDictionary(Of Integer, Type)
        Dim n As Integer
        For Each t In GetType(ddSync).Assembly.GetTypes()
            If t.IsSubclassOf(GetType(dbversion)) AndAlso t.Name.StartsWith("dbversion") AndAlso Integer.TryParse(t.Name.Substring(9), n) Then
                steps(n) = t
            End If
        Next
        Return steps
    End Function

    ''' <summary>
    ''' Runs the Shared Import(ddSync) of the seed classes whose name starts with prefix.
    ''' </summary>
    Private Sub ImportSeeds(prefix As String)
        For Each t In GetType(ddSync).Assembly.GetTypes().Where(Function(x) x.Name.StartsWith(prefix)).OrderBy(Function(x) x.Name)
            Dim m = t.GetMethod("Import", BindingFlags.Public Or BindingFlags.Static)
            If m Is Nothing Then Continue For
            SetProgress(95, t.Name)
            Try
                m.Invoke(Nothing, New Object() {Me})
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        Next
    End Sub

#End Region

#Region "Connection and statements"

    Private Function Connection() As FbConnection
        If _connection Is Nothing Then
            _connection = New FbConnection(_csb.ToString)
        End If
        If _connection.State <> ConnectionState.Open Then _connection.Open()
        Return _connection
    End Function

    ''' <summary>
    ''' True when the database can be opened.
    ''' </summary>
    Public ReadOnly Property exists As Boolean
        Get
            Try
                Using c As New FbConnection(_csb.ToString)
                    c.Open()
                End Using
                Return True
            Catch ex As FbException
                Return False
            End Try
        End Get
    End Property

    Public Sub BeginTransaction()
        If _transaction Is Nothing Then _transaction = Connection().BeginTransaction()
    End Sub

    Public Sub CommitTransaction()
        If _transaction IsNot Nothing Then
            _transaction.Commit()
            _transaction.Dispose()
            _transaction = Nothing
        End If
    End Sub

    Public Sub RollbackTransaction()
        If _transaction IsNot Nothing Then
            _transaction.Rollback()
            _transaction.Dispose()
            _transaction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A command on the connection, in the open transaction (autocommit when none is open).
    ''' </summary>
    Public Function SQLcommand(sql As String) As FbCommand
        Return New FbCommand(sql, Connection(), _transaction)
    End Function

    Public Function __ExecuteSQLcommand(cmd As FbCommand) As Integer
        cmd.Connection = Connection()
        cmd.Transaction = _transaction
        Try
            Return cmd.ExecuteNonQuery()
        Catch ex As FbException
            ' A failed statement ends the open transaction; the caller begins a new one.
            RollbackTransaction()
            Throw
        End Try
    End Function

    Public Sub ExecuteSQL(sql As String)
        Using cmd = SQLcommand(sql)
            __ExecuteSQLcommand(cmd)
        End Using
    End Sub

    Public Sub ExecuteSQLstatement(sql As String)
        ExecuteSQL(sql)
    End Sub

    ''' <summary>
    ''' Runs and commits the statement by itself, outside any transaction of this object.
    ''' </summary>
    Public Sub __ExecuteSQLNoTransaction(sql As String)
        CommitTransaction()
        Using cmd = SQLcommand(sql)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Runs sql with @name parameters taken from the public properties of parameters (or the
    ''' entries of a dictionary).
    ''' </summary>
    Public Sub RunSQL(sql As String, parameters As Object)
        Using cmd = SQLcommand(sql)
            AddParameters(cmd, parameters)
            __ExecuteSQLcommand(cmd)
        End Using
    End Sub

    Private Shared Sub AddParameters(cmd As FbCommand, parameters As Object)
        If parameters Is Nothing Then Return
        If TypeOf parameters Is IDictionary(Of String, Object) Then
            For Each kv In CType(parameters, IDictionary(Of String, Object))
                cmd.Parameters.Add(kv.Key, If(kv.Value, DBNull.Value))
            Next
            Return
        End If
        For Each p In parameters.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            cmd.Parameters.Add(p.Name, If(p.GetValue(parameters), DBNull.Value))
        Next
    End Sub

    Public Function getSQLvalues(sql As String) As List(Of Dictionary(Of String, Object))
        Dim rows As New List(Of Dictionary(Of String, Object))
        Using cmd = SQLcommand(sql)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For i = 0 To r.FieldCount - 1
                        row(r.GetName(i)) = If(r.IsDBNull(i), Nothing, r.GetValue(i))
                    Next
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    Public Function getSQLvalue(sql As String) As Object
        Using cmd = SQLcommand(sql)
            Dim v = cmd.ExecuteScalar()
            Return If(v Is DBNull.Value, Nothing, v)
        End Using
    End Function

    Private Function getSQLvalue(sql As String, parameters As Object) As Object
        Using cmd = SQLcommand(sql)
            AddParameters(cmd, parameters)
            Dim v = cmd.ExecuteScalar()
            Return If(v Is DBNull.Value, Nothing, v)
        End Using
    End Function

    Public Function TableExists(name As String) As Boolean
        Return CInt(getSQLvalue("SELECT COUNT(*) FROM RDB$RELATIONS WHERE RDB$RELATION_NAME = @n", New With {.n = name.ToUpperInvariant})) > 0
    End Function

    Public Function ColumnExists(table As String, column As String) As Boolean
        Return CInt(getSQLvalue("SELECT COUNT(*) FROM RDB$RELATION_FIELDS WHERE RDB$RELATION_NAME = @t AND RDB$FIELD_NAME = @c",
                                New With {.t = table.ToUpperInvariant, .c = column.ToUpperInvariant})) > 0
    End Function

    Private Function ObjectExists(sql As String, name As String) As Boolean
        Return CInt(getSQLvalue(sql, New With {.n = name.ToUpperInvariant})) > 0
    End Function

    Private Function GeneratorExists(name As String) As Boolean
        Return ObjectExists("SELECT COUNT(*) FROM RDB$GENERATORS WHERE RDB$GENERATOR_NAME = @n", name)
    End Function

    ''' <summary>
    ''' Closes the connection; work not committed is rolled back.
    ''' </summary>
    Public Sub CloseConnection()
        RollbackTransaction()
        If _connection IsNot Nothing Then
            _connection.Close()
            _connection.Dispose()
            _connection = Nothing
        End If
    End Sub

    Public Sub Cleanup()
        CloseConnection()
        FbConnection.ClearAllPools()
    End Sub

#End Region

#Region "Create, sync, upgrade"

    ''' <summary>
    ''' Creates the database with every defined table, its generator, key trigger, foreign keys
    ''' and indexes, adds the seed data and stamps the current version.
    ''' </summary>
    Public Sub CreateDB()
        SetProgress(0, "Creating database " & _name)
        FbConnection.CreateDatabase(_csb.ToString, 16384, True, False)
        CreateDomains()
        __ExecuteSQLNoTransaction("CREATE GENERATOR C_AUDITNO")
        CreateMissing(Tables)

        SetProgress(90, "Adding data")
        ImportSeeds("NewDatabaseData_")
        ImportSeeds("CommonDatabaseData_")
        Dim steps = FindSteps()
        For Each n In NewDatabaseDataSteps
            If steps.ContainsKey(n) Then
                CType(Activator.CreateInstance(steps(n), Me), dbversion).Up()
                CommitTransaction()
            End If
        Next
        ResetGenerators()
        StoreVersion(dbversioning.DBversion)
        CommitTransaction()
        SetProgress(100, "Database created")
    End Sub

    Private Sub CreateDomains()
        ' MONEY_D and BOOLEAN_D are named in the project's own SQL casts.
        For Each d In {"MONEYDETAIL_D AS NUMERIC(15,4)", "MONEY_D AS NUMERIC(12,2)", "BOOLEAN_D AS SMALLINT"}
            If Not ObjectExists("SELECT COUNT(*) FROM RDB$FIELDS WHERE RDB$FIELD_NAME = @n", d.Split(" "c)(0)) Then
                __ExecuteSQLNoTransaction("CREATE DOMAIN " & d)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the defined tables and columns the database lacks, with their generators, triggers,
    ''' foreign keys and indexes. Nothing is dropped or altered.
    ''' </summary>
    Public Sub Sync()
        CommitTransaction()
        CreateDomains()
        CreateMissing(Tables)
    End Sub

    Private Sub CreateMissing(defs As List(Of ddTable))
        Dim existing As New HashSet(Of String)(getSQLvalues("SELECT TRIM(RDB$RELATION_NAME) AS n FROM RDB$RELATIONS").Select(Function(r) CStr(r("n"))))
        Dim existingColumns As New HashSet(Of String)(getSQLvalues("SELECT TRIM(RDB$RELATION_NAME) || '.' || TRIM(RDB$FIELD_NAME) AS n FROM RDB$RELATION_FIELDS").Select(Function(r) CStr(r("n"))))
        Dim newColumns As New List(Of KeyValuePair(Of ddTable, ddColumn))
        Dim i = 0

        For Each t In defs
            i += 1
            SetProgress(CInt(i * 40 / defs.Count), t.tblname)
            If Not existing.Contains(t.tblname.ToUpperInvariant) Then
                Dim cols = t.Columns.Select(Function(c) ColumnSQL(c)).ToList
                If t._primarykeycolumn IsNot Nothing Then cols.Add(String.Format("PRIMARY KEY ({0})", t._primarykeycolumn._colname))
                __ExecuteSQLNoTransaction(String.Format("CREATE TABLE {0} ({1})", t.tblname, String.Join(", ", cols)))
                newColumns.AddRange(t.Columns.Select(Function(c) New KeyValuePair(Of ddTable, ddColumn)(t, c)))
            Else
                For Each c In t.Columns
                    If Not existingColumns.Contains(t.tblname.ToUpperInvariant & "." & c._colname.ToUpperInvariant) Then
                        __ExecuteSQLNoTransaction(String.Format("ALTER TABLE {0} ADD {1}", t.tblname, ColumnSQL(c)))
                        newColumns.Add(New KeyValuePair(Of ddTable, ddColumn)(t, c))
                    End If
                Next
            End If
        Next

        i = 0
        For Each t In defs
            i += 1
            SetProgress(40 + CInt(i * 20 / defs.Count), "Generators " & t.tblname)
            Dim pk = t._primarykeycolumn
            If pk IsNot Nothing AndAlso pk.generatorName IsNot Nothing Then
                If Not GeneratorExists(pk.generatorName) Then __ExecuteSQLNoTransaction("CREATE GENERATOR " & pk.generatorName)
                Dim trg = ShortName(t.tblname.ToUpperInvariant & "_BI")
                If Not ObjectExists("SELECT COUNT(*) FROM RDB$TRIGGERS WHERE RDB$TRIGGER_NAME = @n", trg) Then
                    __ExecuteSQLNoTransaction(String.Format(
                        "CREATE TRIGGER {0} FOR {1} ACTIVE BEFORE INSERT POSITION 0 AS BEGIN IF (NEW.{2} IS NULL OR NEW.{2} = 0) THEN NEW.{2} = GEN_ID({3}, 1); END",
                        trg, t.tblname, pk._colname, pk.generatorName))
                End If
            End If
            For Each ix In t._indexes
                If Not ObjectExists("SELECT COUNT(*) FROM RDB$INDICES WHERE RDB$INDEX_NAME = @n", ix.name) Then
                    __ExecuteSQLNoTransaction(String.Format("CREATE {0}{1}INDEX {2} ON {3} ({4})",
                        If(ix.unique, "UNIQUE ", ""), If(ix.descending, "DESCENDING ", ""), ix.name, t.tblname, String.Join(",", ix.columns)))
                End If
            Next
        Next

        i = 0
        For Each kv In newColumns.Where(Function(x) x.Value.isForeignKey)
            i += 1
            SetProgress(60 + CInt(i * 20 / Math.Max(newColumns.Count, 1)), "Foreign keys " & kv.Key.tblname)
            Dim c = kv.Value
            Dim target = GetTableByName(c.ForeignKeyTableString)
            ' A key can only refer to a defined table with a primary key.
            If target Is Nothing OrElse target._primarykeycolumn Is Nothing Then Continue For
            __ExecuteSQLNoTransaction(String.Format("ALTER TABLE {0} ADD FOREIGN KEY ({1}) REFERENCES {2} ({3}){4}{5}",
                kv.Key.tblname, c._colname, target.tblname, target._primarykeycolumn._colname,
                If(c.ForeignKey_OnDelete = ForeignKey_Delete_Action.CASCADE, " ON DELETE CASCADE", If(c.ForeignKey_OnDelete = ForeignKey_Delete_Action.SetNull, " ON DELETE SET NULL", "")),
                If(c.ForeignKey_OnUpdate = ForeignKey_Update_Action.Update, " ON UPDATE CASCADE", "")))
        Next

        For Each t In defs
            For Each trg In t._triggers
                __ExecuteSQLNoTransaction(trg)
            Next
        Next
    End Sub

    Private Shared Function ColumnSQL(c As ddColumn) As String
        Return c._colname & " " & c.SQLType() & If(c.NotNull, " NOT NULL", "")
    End Function

    ''' <summary>
    ''' Firebird 3 names hold at most 31 characters.
    ''' </summary>
    Friend Shared Function ShortName(n As String) As String
        Return If(n.Length > 31, n.Substring(0, 31), n)
    End Function

    ''' <summary>
    ''' Version stored in C_DATABASE_INFO; 0 when the database holds none.
    ''' </summary>
    Public Function GetDatabaseVersion() As Integer
        If Not TableExists("C_DATABASE_INFO") Then Return 0
        Return CInt(If(getSQLvalue("SELECT MAX(dbversion) FROM c_database_info"), 0))
    End Function

    Private Sub StoreVersion(v As Integer)
        RunSQL("UPDATE OR INSERT INTO c_database_info (prikey, dbversion) VALUES (1, @v)", New With {.v = v})
        If GetTableByName("core_db") IsNot Nothing Then
            ' version_mayor 2: this layout (integer keys, Firebird 3); BasicDBData reads 2 also
            ' where CORE_DB is missing.
            RunSQL("UPDATE OR INSERT INTO core_db (coredbno, version_i, version_ts, version_mayor) VALUES (1, @v, CURRENT_TIMESTAMP, 2) MATCHING (coredbno)", New With {.v = v})
        End If
    End Sub

    ''' <summary>
    ''' Runs the pending steps' UpBeforeSync ascending, the schema sync, the pending steps' Up
    ''' ascending and the common seed data, then stores the current version.
    ''' </summary>
    Public Sub Upgrade()
        Dim current = GetDatabaseVersion()
        Dim pending = FindSteps().Where(Function(kv) kv.Key > current AndAlso kv.Key <= dbversioning.DBversion).ToList
        CreateDomains()

        For Each kv In pending
            SetProgress(0, "UpBeforeSync " & kv.Key)
            CType(Activator.CreateInstance(kv.Value, Me), dbversion).UpBeforeSync()
            CommitTransaction()
        Next

        Sync()

        For Each kv In pending
            SetProgress(85, "Up " & kv.Key)
            CType(Activator.CreateInstance(kv.Value, Me), dbversion).Up()
            CommitTransaction()
        Next

        ImportSeeds("CommonDatabaseData_")
        If current < dbversioning.DBversion Then StoreVersion(dbversioning.DBversion)
        CommitTransaction()
        SetProgress(100, "Upgrade complete")
    End Sub

#End Region

#Region "Maintenance"

    ''' <summary>
    ''' Rebuilds every index that is not a key's (inactive, then active) and recomputes the
    ''' selectivity of all.
    ''' </summary>
    Public Sub RebuildIndexes()
        CommitTransaction()
        Dim rows = getSQLvalues("SELECT TRIM(i.RDB$INDEX_NAME) AS n, (SELECT COUNT(*) FROM RDB$RELATION_CONSTRAINTS rc WHERE rc.RDB$INDEX_NAME = i.RDB$INDEX_NAME) AS k FROM RDB$INDICES i WHERE COALESCE(i.RDB$SYSTEM_FLAG, 0) = 0")
        Dim i = 0
        For Each r In rows
            i += 1
            Dim n = CStr(r("n"))
            SetProgress(CInt(i * 100 / rows.Count), "Index " & n)
            If CInt(r("k")) = 0 Then
                __ExecuteSQLNoTransaction(String.Format("ALTER INDEX {0} INACTIVE", n))
                __ExecuteSQLNoTransaction(String.Format("ALTER INDEX {0} ACTIVE", n))
            End If
            __ExecuteSQLNoTransaction(String.Format("SET STATISTICS INDEX {0}", n))
        Next
    End Sub

    ''' <summary>
    ''' Sets each table's key generator to the table's highest key.
    ''' </summary>
    Public Sub ResetGenerators()
        For Each t In Tables
            Dim pk = t._primarykeycolumn
            If pk Is Nothing OrElse pk.generatorName Is Nothing OrElse Not GeneratorExists(pk.generatorName) Then Continue For
            Dim max = CLng(If(getSQLvalue(String.Format("SELECT MAX({0}) FROM {1}", pk._colname, t.tblname)), 0L))
            __ExecuteSQLNoTransaction(String.Format("ALTER SEQUENCE {0} RESTART WITH {1}", pk.generatorName, max))
        Next
    End Sub

    Private Function Configuration() As FbConfiguration
        Return New FbConfiguration(_csb.ToString)
    End Function

    ''' <summary>
    ''' Disconnects every other user: the database goes to single-user shutdown, where this
    ''' object's connection is the only one.
    ''' </summary>
    Public Sub WaitForExclusiveUse()
        CloseConnection()
        SetProgress(10, "Shutting down database")
        Configuration().DatabaseShutdown2(FbShutdownOnlineMode.Single, FbShutdownType.ForceShutdown, 0)
        SetProgress(100, "Database in exclusive use")
    End Sub

    Public Sub BringOnline()
        CloseConnection()
        Try
            Configuration().DatabaseOnline2(FbShutdownOnlineMode.Normal)
        Catch ex As FbException When ex.Message.Contains("shutdown mode is invalid")
            ' Already online: Firebird refuses to bring an online database online again.
        End Try
        SetProgress(100, "Database online")
    End Sub

#End Region

End Class
