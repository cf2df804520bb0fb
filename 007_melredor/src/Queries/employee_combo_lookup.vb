' Builds a lookup list of employees, each row carrying a computed display_ text.
' employee_combo_lookup_qry runs the SELECT supplied by employee_combo_lookup and returns the
' filled rows as a binding list. Rows are filled either from a data reader, using a
' column-to-ordinal map, or from a name-to-value dictionary. Both loaders write the backing fields
' directly and raise no change notifications. The row type reports no table, no primary key and no
' key column name, so __SQL_Select_All alone defines its rows.
Namespace Queries

Public Class employee_combo_lookup_qry
    Inherits MelreDorQuery(Of employee_combo_lookup)

    ''' <summary>
    ''' Sets the base query's _readonly_fast_mode flag right after base construction, so it is
    ''' already in place before All or any other caller invokes Run.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Builds a fresh query object on the given context, runs it once and hands back its List, so
    ''' each call constructs and runs a new query.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of employee_combo_lookup)
        Dim q As New employee_combo_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class

''' <summary>
''' One result row of the lookup. The private fields hold the data: the public properties add change
''' notification, while the dictionary and reader loaders bypass it.
''' </summary>
Public Class employee_combo_lookup
    Inherits DDBaseGeneric(Of employee_combo_lookup)

    Private _empcode As String
    Private _firstname As String
    Private _lastname As String
    Private _empno As Nullable(Of Integer)
    Private _display_ As String
    Private _aktief As Boolean

    <Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            ' Returns the same constant string for every instance. Nothing here derives it from
            ' the SQL text at runtime.
            Return "dbe40bbe0129466e1940ac067b7580aafadacd2a"
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            ' Returns Nothing for the table name, so the rows are described only by the SELECT in
            ' __SQL_Select_All.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Always reads as Nothing, and the empty setter discards whatever is assigned, so a key set
    ''' through the base type does not stick.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' An empty string rather than Nothing, consistent with the row having no primary key.
            Return ""
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            ' A Nothing value counts as a change only when the field is not already Nothing.
            ' Otherwise String.Equals compares ordinally and case-sensitively, so changing 'Ann'
            ' to 'ann' fires PropertyHasChanged but reassigning 'Ann' does not.
            Dim setPropertyTable = False
            If value Is Nothing Then
                If Not _empcode Is Nothing Then
                    setPropertyTable = True
                End If
            ElseIf Not value.Equals(_empcode) Then
                setPropertyTable = True
            End If
            If setPropertyTable Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property firstname As String
        Get
            Return _firstname
        End Get
        Set(value As String)
            Dim setPropertyTable = False
            If value Is Nothing Then
                If Not _firstname Is Nothing Then
                    setPropertyTable = True
                End If
            ElseIf Not value.Equals(_firstname) Then
                setPropertyTable = True
            End If
            If setPropertyTable Then
                _firstname = value
                PropertyHasChanged("firstname")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property lastname As String
        Get
            Return _lastname
        End Get
        Set(value As String)
            Dim setPropertyTable = False
            If value Is Nothing Then
                If Not _lastname Is Nothing Then
                    setPropertyTable = True
                End If
            ElseIf Not value.Equals(_lastname) Then
                setPropertyTable = True
            End If
            If setPropertyTable Then
                _lastname = value
                PropertyHasChanged("lastname")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property empno As Integer?
        Get
            Return _empno
        End Get
        Set(value As Integer?)
            Dim setPropertyTable = False
            ' Nullable comparison: setting 5 when the field holds 5 does nothing, while going from
            ' 5 to Nothing or from Nothing to 5 raises PropertyHasChanged.
            If value Is Nothing Then
                If Not _empno Is Nothing Then
                    setPropertyTable = True
                End If
            ElseIf Not value.Equals(_empno) Then
                setPropertyTable = True
            End If
            If setPropertyTable Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property display_ As String
        Get
            Return _display_
        End Get
        Set(value As String)
            Dim setPropertyTable = False
            If value Is Nothing Then
                If Not _display_ Is Nothing Then
                    setPropertyTable = True
                End If
            ElseIf Not value.Equals(_display_) Then
                setPropertyTable = True
            End If
            If setPropertyTable Then
                _display_ = value
                PropertyHasChanged("display_")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property aktief As Boolean
        Get
            Return _aktief
        End Get
        Set(value As Boolean)
            Dim setPropertyTable = False
            ' Boolean has no Nothing case, so a plain inequality test decides whether to assign
            ' and notify.
            If Not _aktief = value Then
                setPropertyTable = True
            End If
            If setPropertyTable Then
                _aktief = value
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each of the six field names to its .NET type, with empno as a nullable Integer. The
    ''' names match the keys read by _FromDictionary and written by _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim f As New Dictionary(Of String, System.Type)(6)
        f("empcode") = GetType(String)
        f("firstname") = GetType(String)
        f("lastname") = GetType(String)
        f("empno") = GetType(Integer?)
        f("display_") = GetType(String)
        f("aktief") = GetType(Boolean)
        Return f
    End Function

    ''' <summary>
    ''' Copies only the keys present in dict and leaves the other fields unchanged. It writes the
    ''' fields directly, so no PropertyHasChanged is raised, and DBNull becomes Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim obj As Object = Nothing

        If dict.TryGetValue("empcode", obj) Then
            If obj Is DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CStr(obj)
            End If
        End If

        If dict.TryGetValue("firstname", obj) Then
            If obj Is DBNull.Value Then
                _firstname = Nothing
            Else
                _firstname = CStr(obj)
            End If
        End If

        If dict.TryGetValue("lastname", obj) Then
            If obj Is DBNull.Value Then
                _lastname = Nothing
            Else
                _lastname = CStr(obj)
            End If
        End If

        If dict.TryGetValue("empno", obj) Then
            If obj Is DBNull.Value Then
                _empno = Nothing
            Else
                ' DirectCast needs obj to be a boxed Integer. A boxed Long or Decimal throws
                ' InvalidCastException instead of converting, unlike the CStr and CBool
                ' conversions used for the other fields.
                _empno = DirectCast(obj, Integer?)
            End If
        End If

        If dict.TryGetValue("display_", obj) Then
            If obj Is DBNull.Value Then
                _display_ = Nothing
            Else
                _display_ = CStr(obj)
            End If
        End If

        If dict.TryGetValue("aktief", obj) Then
            If obj Is DBNull.Value Then
                ' Assigning Nothing to a Boolean yields False, so a DBNull aktief loads as False.
                _aktief = Nothing
            Else
                _aktief = CBool(obj)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Writes all six fields on every call. Null fields are stored as Nothing, not DBNull.
        Dim dict = New Dictionary(Of String, Object)(6)

        dict("empcode") = _empcode

        dict("firstname") = _firstname

        dict("lastname") = _lastname

        dict("empno") = _empno

        dict("display_") = _display_

        dict("aktief") = _aktief

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps field names to reader ordinals, and a field whose name is absent keeps its
    ''' current value. The typed getters expect matching provider types, Int32 for empno and Boolean
    ''' for aktief, and may throw on a mismatch.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("firstname", idx) Then
            If reader.IsDBNull(idx) Then
                _firstname = Nothing
            Else
                _firstname = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("lastname", idx) Then
            If reader.IsDBNull(idx) Then
                _lastname = Nothing
            Else
                _lastname = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("display_", idx) Then
            If reader.IsDBNull(idx) Then
                _display_ = Nothing
            Else
                _display_ = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("aktief", idx) Then
            If reader.IsDBNull(idx) Then
                _aktief = Nothing
            Else
                _aktief = reader.GetBoolean(idx)
            End If
        End If
    End Sub

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' display_ prefers EMPCODE and falls back to first and last name joined by a space,
            ' each cast to varchar(50). Example: EMPCODE NULL, FIRSTNAME 'Ann', LASTNAME 'Lee'
            ' gives 'Ann Lee', while EMPCODE 'E7' gives 'E7'. Under standard SQL, || with a NULL
            ' name part makes the fallback NULL. With no WHERE clause, every EMPLOYEES row is
            ' returned whatever its aktief value.
            Return <sql><![CDATA[SELECT
  EMPLOYEES.EMPCODE,
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.EMPNO,
  coalesce(cast(EMPLOYEES.EMPCODE as varchar(50)),cast(EMPLOYEES.FIRSTNAME||' '||EMPLOYEES.LASTNAME as varchar(50))) as display_,
  EMPLOYEES.aktief
FROM
  EMPLOYEES]]></sql>.Value
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Counts the rows of the same SELECT wrapped as a subquery, so any edit to
            ' __SQL_Select_All must be repeated here to keep counts and lists in agreement.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  EMPLOYEES.EMPCODE,
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.EMPNO,
  coalesce(cast(EMPLOYEES.EMPCODE as varchar(50)),cast(EMPLOYEES.FIRSTNAME||' '||EMPLOYEES.LASTNAME as varchar(50))) as display_,
  EMPLOYEES.aktief
FROM
  EMPLOYEES)]]></sql>.Value
        End Get
    End Property


End Class

End Namespace
