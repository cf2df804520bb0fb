' Holds one row of a read-only select over ST_ADJUSTMENT, with left joins adding the warehouse
' name, branch name, GL account path and employee code. A row is filled from an IDataReader by
' _FromSQLReader, or from a name/value dictionary by _FromDictionary, and _ToDictionary turns it
' back into a dictionary. Both loaders write the backing fields directly, so loading raises no
' PropertyHasChanged calls. The public setters raise that call only when the new value differs
' from the stored one. The same fourteen lower-case names key the loaders, the dictionary export,
' _Fields and the SQL aliases, so a column rename must be made in all of them.
Imports System.Text
Imports melredor.Utils

Namespace Queries
Public Class stock_adjustment_lookup
    Inherits DDBaseGeneric(Of stock_adjustment_lookup)

    ''' <summary>
    ''' Returns a fixed string constant; IgnoreDataMember keeps it, like the other double-underscore
    ''' members, out of data-contract serialization.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "8ae748891c75a728964d72263b6ce6a506812059"
        End Get
    End Property

    ''' <summary>
    ''' No table name is given because the rows come from the multi-table join in __SQL_Select_All
    ''' rather than from one table.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always yields Nothing and the setter discards what it is given, so assigning a
    ''' key to this row has no effect.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Paired with the Nothing key above: the row declares no key column.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

#Region "Fields"

    ''' <summary>
    ''' Filled from STOCK_WAREHOUSE.NAME under the alias warehousename; it is Nothing when the left
    ''' join finds no warehouse.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property warehousename() As String
        Get
            Return _warehousename
        End Get
        Set(ByVal Value As String)
            ' Every setter in this region follows this pattern: work out whether the value really
            ' changes, and only then store it and notify.
            Dim _changed As Boolean = False

            ' Null is tested first because Value.Equals cannot be called on Nothing; Nothing over
            ' Nothing is no change, and Nothing over a string is a change.
            If Value Is Nothing Then
                If Not Me._warehousename Is Nothing Then _changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so setting "Main" over "MAIN"
                ' counts as a change and notifies, while setting "Main" over "Main" does nothing.
                If Not Value.Equals(Me._warehousename) Then _changed = True
            End If

            If _changed Then
                Me._warehousename = Value
                ' The field is written before the notification, so anything the notification
                ' triggers that reads the property sees the new value.
                Me.PropertyHasChanged("warehousename")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field; the loaders below write it directly, bypassing the change check and the
    ''' notification.
    ''' </summary>
    Private Dim _warehousename As String

    ''' <summary>
    ''' Nullable setters differ from the string ones only in testing HasValue instead of Is Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property stadjno() As System.Nullable(Of Integer)
        Get
            Return _stadjno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            ' A value-less Value over a stored number is a change, for example Nothing over 12;
            ' Nothing over Nothing is not.
            If Not Value.HasValue Then
                If Me._stadjno.HasValue Then _changed = True
            Else
                ' Nullable Equals compares the underlying numbers: 12 over 12 is no change, while
                ' 12 over a value-less field returns False and so counts as a change.
                If Not Value.Equals(Me._stadjno) Then _changed = True
            End If

            If _changed Then
                Me._stadjno = Value
                Me.PropertyHasChanged("stadjno")
            End If
        End Set
    End Property
    Private Dim _stadjno As System.Nullable(Of Integer)

    ''' <summary>
    ''' Date equality compares the full tick count, so a value on the same day but with a different
    ''' time of day counts as a change.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property datum() As System.Nullable(Of Date)
        Get
            Return _datum
        End Get
        Set(ByVal Value As System.Nullable(Of Date))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._datum.HasValue Then _changed = True
            Else
                ' A value with a date over an empty field fails Equals and is stored.
                If Not Value.Equals(Me._datum) Then _changed = True
            End If

            If _changed Then
                Me._datum = Value
                Me.PropertyHasChanged("datum")
            End If
        End Set
    End Property
    Private Dim _datum As System.Nullable(Of Date)

    ''' <summary>
    ''' Plain nullable integer column passed through from ST_ADJUSTMENT.AUDITNO.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno() As System.Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._auditno.HasValue Then _changed = True
            Else
                If Not Value.Equals(Me._auditno) Then _changed = True
            End If

            If _changed Then
                Me._auditno = Value
                Me.PropertyHasChanged("auditno")
            End If
        End Set
    End Property
    Private Dim _auditno As System.Nullable(Of Integer)

    ''' <summary>
    ''' String column; a value that differs from the stored one only in case still counts as a
    ''' change.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            Dim _changed As Boolean = False

            If Value Is Nothing Then
                If Not Me._description Is Nothing Then _changed = True
            Else
                If Not Value.Equals(Me._description) Then _changed = True
            End If

            If _changed Then
                Me._description = Value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private Dim _description As String

    ''' <summary>
    ''' Plain nullable integer passed through from ST_ADJUSTMENT.EDIT_USER.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property edit_user() As System.Nullable(Of Integer)
        Get
            Return _edit_user
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._edit_user.HasValue Then _changed = True
            Else
                If Not Value.Equals(Me._edit_user) Then _changed = True
            End If

            If _changed Then
                Me._edit_user = Value
                Me.PropertyHasChanged("edit_user")
            End If
        End Set
    End Property
    Private Dim _edit_user As System.Nullable(Of Integer)

    ''' <summary>
    ''' Also the join key for the EMPLOYEES lookup that supplies empcode; it is not re-read when
    ''' changed here.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empno() As System.Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._empno.HasValue Then _changed = True
            Else
                If Not Value.Equals(Me._empno) Then _changed = True
            End If

            If _changed Then
                Me._empno = Value
                Me.PropertyHasChanged("empno")
            End If
        End Set
    End Property
    Private Dim _empno As System.Nullable(Of Integer)

    ''' <summary>
    ''' The only non-nullable field: it cannot hold null, and it reads 0 until a value is loaded.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property total() As Decimal
        Get
            Return _total
        End Get
        Set(ByVal Value As Decimal)
            Dim _changed As Boolean = False

            ' Decimal compares by numeric value and ignores scale, so setting 1.00 over 1.0 is no
            ' change and the stored value keeps its original scale.
            If Me._total <> Value Then _changed = True

            If _changed Then
                Me._total = Value
                Me.PropertyHasChanged("total")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A database NULL total ends up as 0 here (see the loaders), so a NULL and a real zero look
    ''' the same.
    ''' </summary>
    Private Dim _total As Decimal

    ''' <summary>
    ''' Also the join key for C_BRANCHES that supplies branch_name.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._branchno.HasValue Then _changed = True
            Else
                If Not Value.Equals(Me._branchno) Then _changed = True
            End If

            If _changed Then
                Me._branchno = Value
                Me.PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private Dim _branchno As System.Nullable(Of Integer)

    ''' <summary>
    ''' Also the join key for GLACCOUNT that supplies glaccountname.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property accountno() As System.Nullable(Of Integer)
        Get
            Return _accountno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._accountno.HasValue Then _changed = True
            Else
                If Not Value.Equals(Me._accountno) Then _changed = True
            End If

            If _changed Then
                Me._accountno = Value
                Me.PropertyHasChanged("accountno")
            End If
        End Set
    End Property
    Private Dim _accountno As System.Nullable(Of Integer)

    ''' <summary>
    ''' Also the join key for STOCK_WAREHOUSE that supplies warehousename.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property warehouseno() As System.Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False

            If Not Value.HasValue Then
                If Me._warehouseno.HasValue Then _changed = True
            Else
                If Not Value.Equals(Me._warehouseno) Then _changed = True
            End If

            If _changed Then
                Me._warehouseno = Value
                Me.PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property
    Private Dim _warehouseno As System.Nullable(Of Integer)

    ''' <summary>
    ''' Comes from C_BRANCHES.BRANCH_NAME and is Nothing when no branch row matches.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branch_name() As String
        Get
            Return _branch_name
        End Get
        Set(ByVal Value As String)
            Dim _changed As Boolean = False

            If Value Is Nothing Then
                If Not Me._branch_name Is Nothing Then _changed = True
            Else
                If Not Value.Equals(Me._branch_name) Then _changed = True
            End If

            If _changed Then
                Me._branch_name = Value
                Me.PropertyHasChanged("branch_name")
            End If
        End Set
    End Property
    Private Dim _branch_name As String

    ''' <summary>
    ''' Holds GLACCOUNT.C_PATH under the alias glaccountname; it is Nothing when the account join
    ''' finds nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property glaccountname() As String
        Get
            Return _glaccountname
        End Get
        Set(ByVal Value As String)
            Dim _changed As Boolean = False

            If Value Is Nothing Then
                If Not Me._glaccountname Is Nothing Then _changed = True
            Else
                If Not Value.Equals(Me._glaccountname) Then _changed = True
            End If

            If _changed Then
                Me._glaccountname = Value
                Me.PropertyHasChanged("glaccountname")
            End If
        End Set
    End Property
    Private Dim _glaccountname As String

    ''' <summary>
    ''' Taken from the EMPLOYEES table joined under the alias emp_user on EMPNO.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empcode() As String
        Get
            Return _empcode
        End Get
        Set(ByVal Value As String)
            Dim _changed As Boolean = False

            If Value Is Nothing Then
                If Not Me._empcode Is Nothing Then _changed = True
            Else
                If Not Value.Equals(Me._empcode) Then _changed = True
            End If

            If _changed Then
                Me._empcode = Value
                Me.PropertyHasChanged("empcode")
            End If
        End Set
    End Property
    Private Dim _empcode As String


#End Region


#Region "Private db helper methods"
    ''' <summary>
    ''' Maps each of the fourteen column names to the CLR type used for its field; the initial
    ''' capacity of 14 matches the entry count, and the keys must stay in step with the loaders.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim qtypes As New Dictionary(Of String, System.Type)(14)
        qtypes("warehousename") = GetType(String)
        qtypes("stadjno") = GetType(System.Nullable(Of Integer))
        qtypes("datum") = GetType(System.Nullable(Of Date))
        qtypes("auditno") = GetType(System.Nullable(Of Integer))
        qtypes("description") = GetType(String)
        qtypes("edit_user") = GetType(System.Nullable(Of Integer))
        qtypes("empno") = GetType(System.Nullable(Of Integer))
        qtypes("total") = GetType(Decimal)
        qtypes("branchno") = GetType(System.Nullable(Of Integer))
        qtypes("accountno") = GetType(System.Nullable(Of Integer))
        qtypes("warehouseno") = GetType(System.Nullable(Of Integer))
        qtypes("branch_name") = GetType(String)
        qtypes("glaccountname") = GetType(String)
        qtypes("empcode") = GetType(String)
        Return qtypes
    End Function
    ''' <summary>
    ''' Copies only the keys present in dict, so a partial dictionary updates just those fields and
    ''' leaves the rest as they were; fields are written directly, with no change check or
    ''' notification.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), _
                                         Optional ByVal sanitize As Boolean = False) ' - UPDATING.
        ' A single slot is reused for every lookup; each TryGetValue overwrites it, so no earlier
        ' value leaks into a later field.
        Dim o As Object = Nothing

        If dict.TryGetValue("warehousename", o) Then
            ' DBNull is tested by reference first, so database nulls become Nothing rather than
            ' reaching CType.
            If o Is System.DBNull.Value Then
                Me._warehousename = Nothing
            Else
                ' Any non-DBNull value goes through CType, so a value that cannot be converted to
                ' the field's type raises an exception and stops the load partway, leaving earlier
                ' fields already set.
                Me._warehousename = CType(o, String)

            End If
        End If

        If dict.TryGetValue("stadjno", o) Then
            If o Is System.DBNull.Value Then
                ' Assigning Nothing to a nullable leaves it without a value.
                Me._stadjno = Nothing
            Else
                Me._stadjno = CType(o, System.Nullable(Of Integer))

            End If
        End If

        If dict.TryGetValue("datum", o) Then
            If o Is System.DBNull.Value Then
                Me._datum = Nothing
            Else
                Me._datum = CType(o, System.Nullable(Of Date))

            End If
        End If

        If dict.TryGetValue("auditno", o) Then
            If o Is System.DBNull.Value Then
                Me._auditno = Nothing
            Else
                Me._auditno = CType(o, System.Nullable(Of Integer))

            End If
        End If

        If dict.TryGetValue("description", o) Then
            If o Is System.DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description = CType(o, String)

            End If
        End If

        If dict.TryGetValue("edit_user", o) Then
            If o Is System.DBNull.Value Then
                Me._edit_user = Nothing
            Else
                Me._edit_user = CType(o, System.Nullable(Of Integer))

            End If
        End If

        If dict.TryGetValue("empno", o) Then
            If o Is System.DBNull.Value Then
                Me._empno = Nothing
            Else
                Me._empno = CType(o, System.Nullable(Of Integer))

            End If
        End If

        ' Total is the one field that cannot hold Nothing.
        If dict.TryGetValue("total", o) Then
            If o Is System.DBNull.Value Then
                ' For a Decimal, Nothing means the default value, so a DBNull total is stored as
                ' 0.
                Me._total = Nothing
            Else
                Me._total = CType(o, Decimal)

            End If
        End If

        If dict.TryGetValue("branchno", o) Then
            If o Is System.DBNull.Value Then
                Me._branchno = Nothing
            Else
                Me._branchno = CType(o, System.Nullable(Of Integer))

            End If
        End If

        If dict.TryGetValue("accountno", o) Then
            If o Is System.DBNull.Value Then
                Me._accountno = Nothing
            Else
                Me._accountno = CType(o, System.Nullable(Of Integer))

            End If
        End If

        If dict.TryGetValue("warehouseno", o) Then
            If o Is System.DBNull.Value Then
                Me._warehouseno = Nothing
            Else
                Me._warehouseno = CType(o, System.Nullable(Of Integer))

            End If
        End If

        If dict.TryGetValue("branch_name", o) Then
            If o Is System.DBNull.Value Then
                Me._branch_name = Nothing
            Else
                Me._branch_name = CType(o, String)

            End If
        End If

        If dict.TryGetValue("glaccountname", o) Then
            If o Is System.DBNull.Value Then
                Me._glaccountname = Nothing
            Else
                Me._glaccountname = CType(o, String)

            End If
        End If

        If dict.TryGetValue("empcode", o) Then
            If o Is System.DBNull.Value Then
                Me._empcode = Nothing
            Else
                Me._empcode = CType(o, String)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Always emits all fourteen keys, whatever was loaded, and returns a new dictionary each call.
    ''' Null strings stay Nothing rather than DBNull, and a nullable field without a value boxes to
    ''' Nothing. So passing the result straight back to _FromDictionary restores the same field
    ''' values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(14)
        d("warehousename") = Me._warehousename
        d("stadjno") = Me._stadjno
        d("datum") = Me._datum
        d("auditno") = Me._auditno
        d("description") = Me._description
        d("edit_user") = Me._edit_user
        d("empno") = Me._empno
        ' Total is always a boxed Decimal here, 0 when the column was NULL.
        d("total") = Me._total
        d("branchno") = Me._branchno
        d("accountno") = Me._accountno
        d("warehouseno") = Me._warehouseno
        d("branch_name") = Me._branch_name
        d("glaccountname") = Me._glaccountname
        d("empcode") = Me._empcode
        Return d
    End Function
    ''' <summary>
    ''' colidx maps a column name to its ordinal in the reader; a field is read only when its name
    ''' is in the map, so a select without some column leaves that field untouched. Fields are
    ''' written directly, without notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, _
                                        ByVal colidx As Dictionary(Of String, Integer)) ' - SELECTING.
        ' Reused for every lookup; each TryGetValue overwrites it before it is used.
        Dim idx = 0

        If colidx.TryGetValue("warehousename", idx) Then
            ' IsDBNull is checked before each typed getter because those getters do not return
            ' null for a NULL column.
            If reader.IsDBNull(idx) Then
                Me._warehousename = Nothing
            Else
                ' The typed getters expect the column's provider type to match, for example
                ' GetInt32 for the integer keys and GetDecimal for TOTAL; a different column type
                ' may make them throw.
                Me._warehousename = reader.GetString(idx)

            End If
        End If

        If colidx.TryGetValue("stadjno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stadjno = Nothing
            Else
                Me._stadjno = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("datum", idx) Then
            If reader.IsDBNull(idx) Then
                Me._datum = Nothing
            Else
                Me._datum = reader.GetDateTime(idx)

            End If
        End If

        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._auditno = Nothing
            Else
                Me._auditno = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                Me._description = Nothing
            Else
                Me._description = reader.GetString(idx)

            End If
        End If

        If colidx.TryGetValue("edit_user", idx) Then
            If reader.IsDBNull(idx) Then
                Me._edit_user = Nothing
            Else
                Me._edit_user = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empno = Nothing
            Else
                Me._empno = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("total", idx) Then
            If reader.IsDBNull(idx) Then
                ' As in _FromDictionary, a NULL total becomes 0 because Decimal cannot hold
                ' Nothing.
                Me._total = Nothing
            Else
                Me._total = reader.GetDecimal(idx)

            End If
        End If

        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._branchno = Nothing
            Else
                Me._branchno = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("accountno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._accountno = Nothing
            Else
                Me._accountno = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._warehouseno = Nothing
            Else
                Me._warehouseno = reader.GetInt32(idx)

            End If
        End If

        If colidx.TryGetValue("branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._branch_name = Nothing
            Else
                Me._branch_name = reader.GetString(idx)

            End If
        End If

        If colidx.TryGetValue("glaccountname", idx) Then
            If reader.IsDBNull(idx) Then
                Me._glaccountname = Nothing
            Else
                Me._glaccountname = reader.GetString(idx)

            End If
        End If

        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empcode = Nothing
            Else
                Me._empcode = reader.GetString(idx)

            End If
        End If

    End Sub

    ''' <summary>
    ''' The SQL sits in an XML literal with CDATA so it can span lines and contain characters such
    ''' as &lt; or &amp; without escaping. Every join is a LEFT JOIN, so each ST_ADJUSTMENT row
    ''' appears even when its warehouse, branch, account or employee is missing, and the joined name
    ''' columns are then NULL. The aliases warehousename and glaccountname are the names the loaders
    ''' look up.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            Dim sxml As XElement = <sql><![CDATA[SELECT
  STOCK_WAREHOUSE.NAME AS warehousename,
  ST_ADJUSTMENT.STADJNO,
  ST_ADJUSTMENT.DATUM,
  ST_ADJUSTMENT.AUDITNO,
  ST_ADJUSTMENT.DESCRIPTION,
  ST_ADJUSTMENT.EDIT_USER,
  ST_ADJUSTMENT.EMPNO,
  ST_ADJUSTMENT.TOTAL,
  ST_ADJUSTMENT.BRANCHNO,
  ST_ADJUSTMENT.ACCOUNTNO,
  ST_ADJUSTMENT.WAREHOUSENO,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH AS glaccountname,
  emp_user.EMPCODE
FROM
  ST_ADJUSTMENT
  LEFT JOIN STOCK_WAREHOUSE ON ST_ADJUSTMENT.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  LEFT JOIN C_BRANCHES ON ST_ADJUSTMENT.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN GLACCOUNT ON ST_ADJUSTMENT.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT JOIN EMPLOYEES emp_user ON ST_ADJUSTMENT.EMPNO = emp_user.EMPNO]]></sql>
            ' Value returns the CDATA text alone, without the enclosing sql tags.
            Return sxml.Value
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Wraps the same select as a derived table and counts its rows, so its inner text must
            ' be kept identical to __SQL_Select_All or the counts will not match the listed rows.
            Dim sxml As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  STOCK_WAREHOUSE.NAME AS warehousename,
  ST_ADJUSTMENT.STADJNO,
  ST_ADJUSTMENT.DATUM,
  ST_ADJUSTMENT.AUDITNO,
  ST_ADJUSTMENT.DESCRIPTION,
  ST_ADJUSTMENT.EDIT_USER,
  ST_ADJUSTMENT.EMPNO,
  ST_ADJUSTMENT.TOTAL,
  ST_ADJUSTMENT.BRANCHNO,
  ST_ADJUSTMENT.ACCOUNTNO,
  ST_ADJUSTMENT.WAREHOUSENO,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH AS glaccountname,
  emp_user.EMPCODE
FROM
  ST_ADJUSTMENT
  LEFT JOIN STOCK_WAREHOUSE ON ST_ADJUSTMENT.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  LEFT JOIN C_BRANCHES ON ST_ADJUSTMENT.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN GLACCOUNT ON ST_ADJUSTMENT.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT JOIN EMPLOYEES emp_user ON ST_ADJUSTMENT.EMPNO = emp_user.EMPNO)]]></sql>
            Return sxml.Value
        End Get
    End Property


#End Region


End Class
End Namespace
