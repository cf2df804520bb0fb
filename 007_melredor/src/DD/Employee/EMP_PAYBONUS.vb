' Holds one row of the EMP_PAYBONUS table, keyed by bonusno, as a serializable object that tracks
' changes to its own fields. Each public setter first passes the incoming value through the base
' class's PropertyModify hook and then compares the result with the stored field. Only when the
' value differs does it store it and call PropertyHasChanged, so assigning the current value again
' raises nothing. The bulk loaders _FromDictionary and _FromSQLReader write the backing fields
' directly and skip that hook, the notification and most setter limits. _ToDictionary emits the
' same twelve keys that _Fields declares and _FromDictionary reads, so a dictionary round trip
' covers every column.
Imports melredor.DD
Imports System.Runtime.Serialization

Namespace DD.Employee
''' <summary>
''' Both attributes are needed for serialization: only members marked DataMember travel in the data
''' contract, so the base-class metadata properties below opt out with IgnoreDataMember.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Emp_Paybonus
    Inherits DDbase

	Private _bonusno As Integer
	''' <summary>
	''' The setter clamps this field to the bounds that Main returns for precision 11, scale 2, but
	''' only outside loading. _FromSQLReader applies just the upper bound, and _FromDictionary
	''' applies neither.
	''' </summary>
	Private _bonus As Decimal
	Private _branchno As Integer
	''' <summary>
	''' This is the only nullable value field, so a DBNull from a loader leaves it without a value.
	''' The other value fields fall back to 0 in that case.
	''' </summary>
	Private _editdate As Date?
	Private _empno As Integer
	Private _fortnightly As Integer
	Private _jaar As Integer
	Private _maand As Integer
	''' <summary>
	''' The setter cuts this field to at most 250 characters, but neither loader does, so a longer
	''' string can still arrive from a dictionary or reader.
	''' </summary>
	Private _nota As String
	Private _serverno As Integer
	Private _useredit As Integer
	Private _week As Integer

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_PAYBONUS"
        End Get
    End Property

    ''' <summary>
    ''' The getter and setter go through the bonusno property rather than the field, so setting the
    ''' key runs PropertyModify and change notification. CInt of Nothing yields 0, and a value that
    ''' cannot convert throws InvalidCastException.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return bonusno
        End Get
        Set(value As Object)
            bonusno = CInt(value)
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' This string must match the "bonusno" key used in _Fields, _ToDictionary and both
            ' loaders.
            Return "bonusno"
        End Get
    End Property

    ''' <summary>
    ''' Carries no DataMember attribute, so it is left out of the data contract. An Integer's
    ''' ToString has no group separators, so a key of 1234 gives "1234".
    ''' </summary>
    Public ReadOnly Property bonusno_NiceID As String
        Get
            Return bonusno.ToString()
        End Get
    End Property
    <DataMember()>
    Public Overridable Property bonusno As Integer
        Get
            Return _bonusno
        End Get
        Set(value As Integer)
            ' The same three steps run in every setter below: PropertyModify may replace the
            ' value, a plain comparison decides whether anything changed, and only then is the
            ' field written and PropertyHasChanged raised.
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("bonusno", value), Integer)
            If Me._bonusno <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _bonusno = value
                PropertyHasChanged("bonusno")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property bonus As decimal
        Get
            Return _bonus
        End Get
        Set(value As decimal)
            Dim dirtyflag As Boolean = False


            ' Clamping is skipped only while an attached _ddx reports _loading, so values being
            ' loaded keep their exact size. An object with no _ddx always clamps.
            If value > Main.MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(11, 2)
                End If
            End If

            If value < Main.MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(11, 2)
                End If
            End If

            ' PropertyModify runs after the clamping, so whatever it returns is stored as-is, even
            ' if that value is outside the bounds just enforced.
            value = CType(PropertyModify("bonus", value), decimal)
            If Me._bonus <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _bonus = value
                PropertyHasChanged("bonus")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property branchno As Integer
        Get
            Return _branchno
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("branchno", value), Integer)
            If Me._branchno <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property editdate As Date?
        Get
            Return _editdate
        End Get
        Set(value As Date?)
            Dim dirtyflag As Boolean = False

            ' Nothing over Nothing counts as no change. Otherwise Nullable.Equals is false
            ' whenever the stored date has no value or differs, including a difference only in the
            ' time part.
            value = CType(PropertyModify("editdate", value), Date?)
            If Not value.HasValue Then
                If _editdate.HasValue Then dirtyflag = True
            Else
                If Not value.Equals(Me._editdate) Then dirtyflag = True
            End If
            If dirtyflag Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property empno As Integer
        Get
            Return _empno
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("empno", value), Integer)
            If Me._empno <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _empno = value
                PropertyHasChanged("empno")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property fortnightly As Integer
        Get
            Return _fortnightly
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("fortnightly", value), Integer)
            If Me._fortnightly <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _fortnightly = value
                PropertyHasChanged("fortnightly")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property jaar As Integer
        Get
            Return _jaar
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("jaar", value), Integer)
            If Me._jaar <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _jaar = value
                PropertyHasChanged("jaar")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property maand As Integer
        Get
            Return _maand
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("maand", value), Integer)
            If Me._maand <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _maand = value
                PropertyHasChanged("maand")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim dirtyflag As Boolean = False

            ' Truncating marks the value dirty on its own. A 300-character string whose first 250
            ' characters equal the current _nota still raises PropertyHasChanged.
            If Not value Is Nothing Then
                If value.Length > 250 Then
                    value = value.Substring(0,250)
                    dirtyflag = True
                End If
            End If

            value = CType(PropertyModify("nota", value), String)
            ' String.Equals is ordinal and case-sensitive, so changing "abc" to "ABC" counts as a
            ' change. Clearing a non-null note to Nothing also counts.
            If value Is Nothing Then
                If Not Me._nota Is Nothing Then dirtyflag = True
            Else
                If Not value.Equals(Me._nota) Then dirtyflag = True
            End If
            If dirtyflag Then
                _nota = value
                PropertyHasChanged("nota")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property serverno As Integer
        Get
            Return _serverno
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("serverno", value), Integer)
            If Me._serverno <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property useredit As Integer
        Get
            Return _useredit
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("useredit", value), Integer)
            If Me._useredit <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If


        End Set
    End Property
    <DataMember()>
    Public Overridable Property week As Integer
        Get
            Return _week
        End Get
        Set(value As Integer)
            Dim dirtyflag As Boolean = False

            value = CType(PropertyModify("week", value), Integer)
            If Me._week <> value Then
                dirtyflag = True
            End If
            If dirtyflag Then
                _week = value
                PropertyHasChanged("week")
            End If


        End Set
    End Property

    ''' <summary>
    ''' Maps each column name to its expected CLR type for DDbase.SanitizeDictionary. The capacity
    ''' of 12 matches the number of entries, and the names must stay in step with _ToDictionary and
    ''' the loaders.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ht As New Dictionary(Of String, Type)(12)

        ht("bonusno") = GetType(Integer)
        ht("bonus") = GetType(Decimal)
        ht("branchno") = GetType(Integer)
        ht("editdate") = GetType(Date?)
        ht("empno") = GetType(Integer)
        ht("fortnightly") = GetType(Integer)
        ht("jaar") = GetType(Integer)
        ht("maand") = GetType(Integer)
        ht("nota") = GetType(String)
        ht("serverno") = GetType(Integer)
        ht("useredit") = GetType(Integer)
        ht("week") = GetType(Integer)
        Return ht
    End Function

    ''' <summary>
    ''' Supplies this class's own field map, so callers can clean a dictionary for this table
    ''' without an instance.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Only keys present in dict are touched, and absent keys leave their fields unchanged, which
    ''' allows partial updates. Setter clamping, truncation, PropertyModify and PropertyHasChanged
    ''' are all bypassed here. When sanitize is False, the values go to CType as given.
    ''' </summary>
    Public Overloads Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        If sanitize Then dict = _SanitizeDictionary(dict)

        ' The variable v is reused for every lookup, and each successful TryGetValue overwrites it
        ' before it is read.
        Dim v As Object = Nothing
        If dict.TryGetValue("bonusno", v) Then
            If v Is DBNull.Value Then
                ' Assigning Nothing to an Integer field stores 0, so a DBNull here cannot be told
                ' apart from a real zero afterwards. The same holds for every Integer and Decimal
                ' field below.
                _bonusno = Nothing
            Else
                ' CType from Object uses Visual Basic conversion, so a boxed Long 7 or the string
                ' "7" both become 7. A value out of Integer range or text that is not numeric
                ' throws.
                _bonusno = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("bonus", v) Then
            If v Is DBNull.Value Then
                _bonus = Nothing
            Else
                _bonus = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("branchno", v) Then
            If v Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("editdate", v) Then
            If v Is DBNull.Value Then
                _editdate = Nothing
            Else
                ' A boxed Date becomes a Date? with that value, and a Nothing entry becomes a
                ' Date? with no value. Any other type throws.
                _editdate = CType(v, Date?)
            End If
        End If
        If dict.TryGetValue("empno", v) Then
            If v Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("fortnightly", v) Then
            If v Is DBNull.Value Then
                _fortnightly = Nothing
            Else
                _fortnightly = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("jaar", v) Then
            If v Is DBNull.Value Then
                _jaar = Nothing
            Else
                _jaar = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("maand", v) Then
            If v Is DBNull.Value Then
                _maand = Nothing
            Else
                _maand = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("nota", v) Then
            If v Is DBNull.Value Then
                _nota = Nothing
            Else
                ' The 250-character limit from the setter is not applied on this path.
                _nota = CType(v, String)
            End If
        End If
        If dict.TryGetValue("serverno", v) Then
            If v Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("useredit", v) Then
            If v Is DBNull.Value Then
                _useredit = Nothing
            Else
                _useredit = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("week", v) Then
            If v Is DBNull.Value Then
                _week = Nothing
            Else
                _week = CType(v, Integer)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fields are boxed as they stand: an editdate with no value and a null nota both appear as
    ''' Nothing, not DBNull. _FromDictionary reads those back unchanged.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

        Dim ht As New Dictionary(Of String, Object)(12)

        ht("bonusno") = _bonusno
        ht("bonus") = _bonus
        ht("branchno") = _branchno
        ht("editdate") = _editdate
        ht("empno") = _empno
        ht("fortnightly") = _fortnightly
        ht("jaar") = _jaar
        ht("maand") = _maand
        ht("nota") = _nota
        ht("serverno") = _serverno
        ht("useredit") = _useredit
        ht("week") = _week

        Return ht

    End Function

    ''' <summary>
    ''' The colidx dictionary maps column names to reader ordinals, so any column absent from it is
    ''' skipped and its field keeps its current value. The typed getters require each column to be
    ''' of the matching database type, or the reader throws.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

        Dim v As Integer = 0
        If colidx.TryGetValue("bonusno", v) Then
            ' IsDBNull is checked first because the typed getters throw on a null column. A null
            ' becomes 0 for numeric fields and Nothing for nota and editdate.
            If reader.IsDBNull(v) Then
                _bonusno = Nothing
            Else
                _bonusno = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("bonus", v) Then
            If reader.IsDBNull(v) Then
                _bonus = Nothing
            Else
                ' Math.Min caps only the upper bound. A stored value above the maximum from
                ' Main.MaxValuePrecisionScale(11, 2) is read as that maximum, while values below
                ' the minimum pass through unchanged.
                _bonus = Math.Min(reader.GetDecimal(v), Main.MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("branchno", v) Then
            If reader.IsDBNull(v) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("editdate", v) Then
            If reader.IsDBNull(v) Then
                _editdate = Nothing
            Else
                ' The non-null DateTime from the reader is widened into Date?, so a row with a
                ' date always yields a field with a value.
                _editdate = reader.GetDateTime(v)
            End If
        End If
        If colidx.TryGetValue("empno", v) Then
            If reader.IsDBNull(v) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("fortnightly", v) Then
            If reader.IsDBNull(v) Then
                _fortnightly = Nothing
            Else
                _fortnightly = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("jaar", v) Then
            If reader.IsDBNull(v) Then
                _jaar = Nothing
            Else
                _jaar = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("maand", v) Then
            If reader.IsDBNull(v) Then
                _maand = Nothing
            Else
                _maand = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("nota", v) Then
            If reader.IsDBNull(v) Then
                _nota = Nothing
            Else
                ' The text is taken in full, so a database value longer than 250 characters is
                ' kept without truncation.
                _nota = reader.GetString(v)
            End If
        End If
        If colidx.TryGetValue("serverno", v) Then
            If reader.IsDBNull(v) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("useredit", v) Then
            If reader.IsDBNull(v) Then
                _useredit = Nothing
            Else
                _useredit = reader.GetInt32(v)
            End If
        End If
        If colidx.TryGetValue("week", v) Then
            If reader.IsDBNull(v) Then
                _week = Nothing
            Else
                _week = reader.GetInt32(v)
            End If
        End If

    End Sub

End Class
End Namespace
