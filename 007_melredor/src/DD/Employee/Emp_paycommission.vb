' Maps one row of the EMP_PAYCOMMISSION table onto an entity with twelve typed columns, keyed by
' commno. Each property setter passes the incoming value through PropertyModify and stores the
' result. It raises PropertyHasChanged only when the stored value actually changes.
' _FromDictionary and _FromSQLReader instead write the backing fields directly, so loading skips
' PropertyModify, change notifications and most range checks. _ToDictionary produces the reverse
' mapping, and _Fields supplies the column names and types that _SanitizeDictionary hands to the
' base SanitizeDictionary.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq

Imports melredor.DD.Interfaces
Imports DD


Namespace DD.Employee

''' <summary>
''' Only members marked DataMember take part in data-contract serialization; the table metadata
''' properties below are marked IgnoreDataMember so they stay out of the serialized form.
''' </summary>
<DataContract()>
<Serializable()>
Public Class Emp_Paycommission
     Inherits DDbase

    ''' <summary>
    ''' Table name reported to the base class for this entity.
    ''' </summary>
    <IgnoreDataMember()> public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_PAYCOMMISSION"
        End Get
        End Property
    ''' <summary>
    ''' The generic primary key is commno. The setter converts with CInt and assigns through the
    ''' commno property, so PropertyModify and change notification still apply; a value CInt cannot
    ''' convert throws.
    ''' </summary>
    <IgnoreDataMember()> public Overrides Property __primarykey As Object
        Get
            Return commno
        End Get
        Set(value as Object)
            commno = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' Column name of the primary key, matching the "commno" key used in every dictionary and
    ''' reader lookup below.
    ''' </summary>
    <IgnoreDataMember()> public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "commno"
        End Get
        End Property
    ''' <summary>
    ''' Text form of the key, e.g. commno 42 gives "42".
    ''' </summary>
    Public ReadOnly Property commno_NiceID as String
        Get
            Return commno.ToString
        End Get
        End Property

''' <summary>
''' Setter pattern shared by the integer properties: PropertyModify may replace the incoming value,
''' and its result is what gets compared and stored. Assigning the value already held stores nothing
''' and raises no PropertyHasChanged.
''' </summary>
<DataMember()>
Public Overloads Overridable Property commno As Integer
    Get
        Return _commno
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        ' CInt is applied to whatever PropertyModify returns, so a result that is not convertible
        ' to Integer throws here before any state changes.
        value = CInt(PropertyModify("commno", value))
        If _commno <> value Then
            mustraise = True
        End If

        If mustraise Then
            _commno = value
            PropertyHasChanged("commno")
        End If

    End Set
End Property
Private _commno as integer

''' <summary>
''' Same compare-then-notify pattern as commno.
''' </summary>
<DataMember()>
Public Overloads Overridable Property branchno As Integer
    Get
        Return _branchno
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("branchno", value))
        If _branchno <> value Then
            mustraise = True
        End If

        If mustraise Then
            _branchno = value
            PropertyHasChanged("branchno")
        End If

    End Set
End Property
Private _branchno as integer

''' <summary>
''' Commission is held to the range of a precision 11, scale 2 decimal before PropertyModify sees
''' it.
''' </summary>
<DataMember()>
Public Overloads Overridable Property commission As Decimal
    Get
        Return _commission
    End Get
    Set(ByVal value As Decimal)
        Dim mustraise As Boolean = False
        ' Clamping is skipped while _ddx reports _loading, so values assigned during a load pass
        ' through unchanged. With no _ddx attached, clamping always applies, e.g. a value above
        ' MaxValuePrecisionScale(11,2) is replaced by that maximum.
        If value > MaxValuePrecisionScale(11,2) Then
            If _ddx Is Nothing OrElse Not _ddx._loading Then
                value = MaxValuePrecisionScale(11,2)
            End If
        End If
        If value < MinValuePrecisionScale(11,2) Then
            If _ddx Is Nothing OrElse Not _ddx._loading Then
                value = MinValuePrecisionScale(11,2)
            End If
        End If
        ' PropertyModify receives the already clamped value, and its result is stored without
        ' being clamped again.
        value = CDec(PropertyModify("commission", value))
        If _commission <> value Then
            mustraise = True
        End If

        If mustraise Then
            _commission = value
            PropertyHasChanged("commission")
        End If

    End Set
End Property
Private _commission as decimal

''' <summary>
''' Nullable date with null-aware change detection.
''' </summary>
<DataMember()>
Public Overloads Overridable Property editdate As System.Nullable(Of Date)
    Get
        Return _editdate
    End Get
    Set(ByVal value As date?)
        Dim mustraise As Boolean = False
        value = CType(PropertyModify("editdate", value), date?)
        ' When the new value is empty, a notification is raised only if a date was previously
        ' stored, so assigning Nothing twice raises nothing.
        If Not Value.HasValue Then
            If _editdate.HasValue Then
                mustraise = True
            End If
        ElseIf Not Value.Equals(_editdate) Then
            mustraise = True
        End If

        If mustraise Then
            _editdate = value
            PropertyHasChanged("editdate")
        End If

    End Set
End Property
Private _editdate as date?

''' <summary>
''' Same compare-then-notify pattern as commno.
''' </summary>
<DataMember()>
Public Overloads Overridable Property empno As Integer
    Get
        Return _empno
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("empno", value))
        If _empno <> value Then
            mustraise = True
        End If

        If mustraise Then
            _empno = value
            PropertyHasChanged("empno")
        End If

    End Set
End Property
Private _empno as integer

<DataMember()>
Public Overloads Overridable Property fortnightly As Integer
    Get
        Return _fortnightly
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("fortnightly", value))
        If _fortnightly <> value Then
            mustraise = True
        End If

        If mustraise Then
            _fortnightly = value
            PropertyHasChanged("fortnightly")
        End If

    End Set
End Property
Private _fortnightly as integer

''' <summary>
''' Same compare-then-notify pattern as commno; no range check is applied to this or the remaining
''' integers.
''' </summary>
<DataMember()>
Public Overloads Overridable Property jaar As Integer
    Get
        Return _jaar
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("jaar", value))
        If _jaar <> value Then
            mustraise = True
        End If

        If mustraise Then
            _jaar = value
            PropertyHasChanged("jaar")
        End If

    End Set
End Property
Private _jaar as integer

<DataMember()>
Public Overloads Overridable Property maand As Integer
    Get
        Return _maand
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("maand", value))
        If _maand <> value Then
            mustraise = True
        End If

        If mustraise Then
            _maand = value
            PropertyHasChanged("maand")
        End If

    End Set
End Property
Private _maand as integer

''' <summary>
''' Text limited to 250 characters before PropertyModify, e.g. a 300-character string keeps only its
''' first 250.
''' </summary>
<DataMember()>
Public Overloads Overridable Property nota As String
    Get
        Return _nota
    End Get
    Set(ByVal value As String)
        Dim mustraise As Boolean = False
        If Not value Is Nothing Then
            If value.Length > 250 Then
                value = value.Substring(0,250)
                ' Truncation forces a notification even if the shortened text equals the stored
                ' one.
                mustraise = true
            End If
        End If
        value = CStr(PropertyModify("nota", value))
        ' Nothing is compared by reference; otherwise String.Equals does an ordinal,
        ' case-sensitive comparison, so a change of letter case alone counts as a change.
        If value Is Nothing Then
            If _nota IsNot Nothing Then
                mustraise = True
            End If
        ElseIf Not value.Equals(_nota) Then
            mustraise = True
        End If

        If mustraise Then
            _nota = value
            PropertyHasChanged("nota")
        End If

    End Set
End Property
Private _nota as string

''' <summary>
''' Same compare-then-notify pattern as commno.
''' </summary>
<DataMember()>
Public Overloads Overridable Property serverno As Integer
    Get
        Return _serverno
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("serverno", value))
        If _serverno <> value Then
            mustraise = True
        End If

        If mustraise Then
            _serverno = value
            PropertyHasChanged("serverno")
        End If

    End Set
End Property
Private _serverno as integer

<DataMember()>
Public Overloads Overridable Property useredit As Integer
    Get
        Return _useredit
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("useredit", value))
        If _useredit <> value Then
            mustraise = True
        End If

        If mustraise Then
            _useredit = value
            PropertyHasChanged("useredit")
        End If

    End Set
End Property
Private _useredit as integer

''' <summary>
''' Same compare-then-notify pattern as commno.
''' </summary>
<DataMember()>
Public Overloads Overridable Property week As Integer
    Get
        Return _week
    End Get
    Set(ByVal value As Integer)
        Dim mustraise As Boolean = False
        value = CInt(PropertyModify("week", value))
        If _week <> value Then
            mustraise = True
        End If

        If mustraise Then
            _week = value
            PropertyHasChanged("week")
        End If

    End Set
End Property
Private _week as integer

    ''' <summary>
    ''' Builds a fresh name-to-type map of all twelve columns on each call, with a capacity of 12
    ''' matching the entry count. Its names must agree with the keys used in _FromDictionary and
    ''' _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields as Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(12)
        dict("commno") = GetType(Integer)

        dict("branchno") = GetType(Integer)

        dict("commission") = GetType(Decimal)

        dict("editdate") = GetType(System.Nullable(Of Date))

        dict("empno") = GetType(Integer)

        dict("fortnightly") = GetType(Integer)

        dict("jaar") = GetType(Integer)

        dict("maand") = GetType(Integer)

        dict("nota") = GetType(String)

        dict("serverno") = GetType(Integer)

        dict("useredit") = GetType(Integer)

        dict("week") = GetType(Integer)

        Return dict
    End function

    ''' <summary>
    ''' Shared wrapper so callers can clean a dictionary against this entity's columns without an
    ''' instance; the cleaning itself happens in the base SanitizeDictionary.
    ''' </summary>
    public Shared Function _SanitizeDictionary(dict as Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End function

    ''' <summary>
    ''' Loads fields straight from a dictionary, bypassing the setters, so no PropertyModify,
    ''' clamping, truncation or notifications occur. A missing key leaves its field untouched,
    ''' DBNull resets a field to 0 or Nothing, and other values go through CInt, CDec, CStr or
    ''' CType, which throw when conversion fails.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of string, Object), Optional ByVal sanitize As Boolean = False)
        ' Sanitizing is opt-in; by default the dictionary is used exactly as passed.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        If dict.TryGetValue("commno", val) Then
            If val Is DBNull.Value Then
                _commno = 0
            Else
                _commno = CInt(val)
            End If
        End If

        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = 0
            Else
                _branchno = CInt(val)
            End If
        End If

        If dict.TryGetValue("commission", val) Then
            If val Is DBNull.Value Then
                ' Nothing assigned to a Decimal gives 0, so a null commission loads as 0.
                _commission = Nothing
            Else
                _commission = CDec(val)
            End If
        End If

        If dict.TryGetValue("editdate", val) Then
            If val Is DBNull.Value Then
                ' DBNull yields an editdate with no value rather than a default date.
                _editdate = CType(Nothing, System.Nullable(Of Date))
            Else
                _editdate = CType(val, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("empno", val) Then
            If val Is DBNull.Value Then
                _empno = 0
            Else
                _empno = CInt(val)
            End If
        End If

        If dict.TryGetValue("fortnightly", val) Then
            If val Is DBNull.Value Then
                _fortnightly = 0
            Else
                _fortnightly = CInt(val)
            End If
        End If

        If dict.TryGetValue("jaar", val) Then
            If val Is DBNull.Value Then
                _jaar = 0
            Else
                _jaar = CInt(val)
            End If
        End If

        If dict.TryGetValue("maand", val) Then
            If val Is DBNull.Value Then
                _maand = 0
            Else
                _maand = CInt(val)
            End If
        End If

        If dict.TryGetValue("nota", val) Then
            If val Is DBNull.Value Then
                ' DBNull maps nota to Nothing, not to an empty string.
                _nota = Nothing
            Else
                _nota = CStr(val)
            End If
        End If

        If dict.TryGetValue("serverno", val) Then
            If val Is DBNull.Value Then
                _serverno = 0
            Else
                _serverno = CInt(val)
            End If
        End If

        If dict.TryGetValue("useredit", val) Then
            If val Is DBNull.Value Then
                _useredit = 0
            Else
                _useredit = CInt(val)
            End If
        End If

        If dict.TryGetValue("week", val) Then
            If val Is DBNull.Value Then
                _week = 0
            Else
                _week = CInt(val)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Always emits all twelve keys from the backing fields. Empty editdate and nota are written as
    ''' Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(12)
        dict("commno") = _commno
        dict("branchno") = _branchno
        dict("commission") = _commission
        dict("editdate") = _editdate
        dict("empno") = _empno
        dict("fortnightly") = _fortnightly
        dict("jaar") = _jaar
        dict("maand") = _maand
        dict("nota") = _nota
        dict("serverno") = _serverno
        dict("useredit") = _useredit
        dict("week") = _week
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column absent from colidx leaves its field as
    ''' it was, so partial selects only fill the columns they return. Fields are set directly,
    ''' without setters or notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = 0
        If colidx.TryGetValue("commno", ord) Then
            ' Null columns reset integers to 0, matching the dictionary loader.
            If reader.IsDBNull(ord) Then
                _commno = 0
            Else
                _commno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("branchno", ord) Then
            If reader.IsDBNull(ord) Then
                _branchno = 0
            Else
                _branchno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("commission", ord) Then
            If reader.IsDBNull(ord) Then
                _commission = Nothing
            Else
                ' Only the upper bound is applied here: a stored value above
                ' MaxValuePrecisionScale(11,2) is capped at that maximum, while values below the
                ' minimum are kept as read.
                _commission = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(11,2))
            End If
        End If

        If colidx.TryGetValue("editdate", ord) Then
            If reader.IsDBNull(ord) Then
                _editdate = CType(Nothing, System.Nullable(Of Date))
            Else
                ' A non-null date column becomes a nullable with a value; null columns above leave
                ' it empty.
                _editdate = reader.GetDateTime(ord)
            End If
        End If

        If colidx.TryGetValue("empno", ord) Then
            If reader.IsDBNull(ord) Then
                _empno = 0
            Else
                _empno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("fortnightly", ord) Then
            If reader.IsDBNull(ord) Then
                _fortnightly = 0
            Else
                _fortnightly = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("jaar", ord) Then
            If reader.IsDBNull(ord) Then
                _jaar = 0
            Else
                _jaar = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("maand", ord) Then
            If reader.IsDBNull(ord) Then
                _maand = 0
            Else
                _maand = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("nota", ord) Then
            If reader.IsDBNull(ord) Then
                _nota = Nothing
            Else
                ' GetString keeps the text as read; the 250-character limit in the nota setter is
                ' not applied on this path.
                _nota = reader.GetString(ord)
            End If
        End If

        If colidx.TryGetValue("serverno", ord) Then
            If reader.IsDBNull(ord) Then
                _serverno = 0
            Else
                _serverno = reader.GetInt32(ord)
            End If
        End If

        If colidx.TryGetValue("useredit", ord) Then
            If reader.IsDBNull(ord) Then
                _useredit = 0
            Else
                _useredit = reader.GetInt32(ord)
            End If
        End If

        ' Last column read.
        If colidx.TryGetValue("week", ord) Then
            If reader.IsDBNull(ord) Then
                _week = 0
            Else
                _week = reader.GetInt32(ord)
            End If
        End If

    End Sub

End Class

End Namespace
