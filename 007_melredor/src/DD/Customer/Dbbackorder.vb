' Holds one row of the DBBACKORDER table as an entity derived from DDbase, keeping sixteen columns
' in private backing fields. Public setters pass each new value through the base PropertyModify
' hook, truncate or clamp some inputs, and call PropertyHasChanged only when the stored value ends
' up different. The loaders _FromDictionary and _FromSQLReader write the backing fields directly,
' so they skip the hook, the limits and change notification. _ToDictionary reads the same fields
' back out under the same names that _Fields declares for sanitizing. A key or column that is
' missing leaves its field untouched, and DBNull becomes 0 or Nothing.
Imports System.Data
Imports System.Runtime.Serialization
Namespace DD.Customer

''' <summary>
''' Serializable covers binary formatters through the fields, while DataContract serializers take
''' only the members marked DataMember, so the IgnoreDataMember metadata and backorderid_NiceID stay
''' out of contract output.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Dbbackorder
    Inherits DDbase

    ''' <summary>
    ''' The base class reads this table name, together with __primarykey and __pkcolname, to tie an
    ''' instance to its row.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBBACKORDER"
        End Get
    End Property
    ''' <summary>
    ''' Routes through the backorderid property, so a key set here also goes through PropertyModify
    ''' and change notification; CInt throws if the object cannot convert to Integer.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return Me.backorderid
        End Get
        Set(ByVal value As Object)
            Me.backorderid = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' Must match the "backorderid" key used in _Fields, _ToDictionary and the loaders, or key
    ''' lookups by column name would miss.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "backorderid"
        End Get
    End Property
    ''' <summary>
    ''' Plain decimal text of the key, e.g. 42 gives "42"; it has no DataMember, so contract
    ''' serialization leaves it out.
    ''' </summary>
    Public ReadOnly Property backorderid_NiceID As String
        Get
            Return Me.backorderid.ToString
        End Get
    End Property
    Private _backorderid As Integer
    <DataMember()>
    Public Overridable Property backorderid As Integer
        Get
            Return Me._backorderid
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' The hook may replace the incoming value, and the comparison runs on its result, so a
            ' hook that returns the current value suppresses the change event.
            value = PropertyModify("backorderid", value)
            If _backorderid <> value Then changed = True
            If changed Then
                Me._backorderid = value
                PropertyHasChanged("backorderid")
            End If
        End Set
    End Property
    Private _branchno As Integer
    <DataMember()>
    Public Overridable Property branchno As Integer
        Get
            Return Me._branchno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("branchno", value)
            If _branchno <> value Then changed = True
            If changed Then
                Me._branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _completed As Integer
    <DataMember()>
    Public Overridable Property completed As Integer
        Get
            Return Me._completed
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("completed", value)
            If _completed <> value Then changed = True
            If changed Then
                Me._completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property
    Private _custno As Integer
    <DataMember()>
    Public Overridable Property custno As Integer
        Get
            Return Me._custno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("custno", value)
            If _custno <> value Then changed = True
            If changed Then
                Me._custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property
    Private _dateordered As Date?
    <DataMember()>
    Public Overridable Property dateordered As Date?
        Get
            Return Me._dateordered
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            ' Unlike the integer setters, a Nullable needs two branches: clearing a stored date
            ' counts as a change, and Equals on a set value against an empty field returns False,
            ' so that counts as a change too.
            value = PropertyModify("dateordered", value)
            If value Is Nothing Then
                If Me._dateordered.HasValue Then changed = True
            Else
                If Not value.Equals(Me._dateordered) Then changed = True
            End If
            If changed Then
                Me._dateordered = value
                PropertyHasChanged("dateordered")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored and loaded as Integer in every path (_Fields, GetInt32, CInt), not as a date.
    ''' </summary>
    Private _datepromised As Integer
    <DataMember()>
    Public Overridable Property datepromised As Integer
        Get
            Return Me._datepromised
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("datepromised", value)
            If _datepromised <> value Then changed = True
            If changed Then
                Me._datepromised = value
                PropertyHasChanged("datepromised")
            End If
        End Set
    End Property
    Private _editdate As Date?
    <DataMember()>
    Public Overridable Property editdate As Date?
        Get
            Return Me._editdate
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            value = PropertyModify("editdate", value)
            If value Is Nothing Then
                If Me._editdate.HasValue Then changed = True
            Else
                If Not value.Equals(Me._editdate) Then changed = True
            End If
            If changed Then
                Me._editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property
    Private _empno As Integer
    <DataMember()>
    Public Overridable Property empno As Integer
        Get
            Return Me._empno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("empno", value)
            If _empno <> value Then changed = True
            If changed Then
                Me._empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property
    Private _nota As String
    <DataMember()>
    Public Overridable Property nota As String
        Get
            Return Me._nota
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Truncation happens before PropertyModify, so the hook sees at most 255 characters
            ' but its own result is not cut again; because changed is already True, a
            ' 300-character input whose first 255 characters equal the stored text still raises
            ' PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If Me._nota IsNot Nothing Then changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so "ab" replacing "AB" counts as a
                ' change.
                If Not value.Equals(Me._nota) Then changed = True
            End If
            If changed Then
                Me._nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _orderno As String
    <DataMember()>
    Public Overridable Property orderno As String
        Get
            Return Me._orderno
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Same 255-character limit and early change flag as nota; a value cut to 255 always
            ' notifies, even if it matches the stored text.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("orderno", value)
            If value Is Nothing Then
                If Me._orderno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(Me._orderno) Then changed = True
            End If
            If changed Then
                Me._orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property
    Private _purchaseno As Integer
    <DataMember()>
    Public Overridable Property purchaseno As Integer
        Get
            Return Me._purchaseno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("purchaseno", value)
            If _purchaseno <> value Then changed = True
            If changed Then
                Me._purchaseno = value
                PropertyHasChanged("purchaseno")
            End If
        End Set
    End Property
    Private _qty As Decimal
    <DataMember()>
    Public Overridable Property qty As Decimal
        Get
            Return Me._qty
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Clamps into the range that the helper gives for precision 13, scale 4, but only when
            ' no _ddx is attached or it is not loading, so values assigned during a load keep
            ' their out-of-range value.
            If value > Global.melredor.Main.MaxValuePrecisionScale(13, 4) AndAlso (Me._ddx Is Nothing OrElse Not Me._ddx._loading) Then
                value = Global.melredor.Main.MaxValuePrecisionScale(13, 4)
            End If
            If value < Global.melredor.Main.MinValuePrecisionScale(13, 4) AndAlso (Me._ddx Is Nothing OrElse Not Me._ddx._loading) Then
                value = Global.melredor.Main.MinValuePrecisionScale(13, 4)
            End If
            ' Clamping runs before the hook, so whatever PropertyModify returns is stored without
            ' being clamped again.
            value = PropertyModify("qty", value)
            ' Decimal comparison ignores scale, so setting 1.00 over a stored 1.0 raises no change
            ' event and keeps the old scale.
            If _qty <> value Then changed = True
            If changed Then
                Me._qty = value
                PropertyHasChanged("qty")
            End If
        End Set
    End Property
    Private _serverno As Integer
    <DataMember()>
    Public Overridable Property serverno As Integer
        Get
            Return Me._serverno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("serverno", value)
            If _serverno <> value Then changed = True
            If changed Then
                Me._serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
    Private _stdesc1 As String
    <DataMember()>
    Public Overridable Property stdesc1 As String
        Get
            Return Me._stdesc1
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Same truncate-then-flag rule as nota, with an 80-character limit: an 81-character
            ' input stores the first 80 characters and always notifies.
            If value IsNot Nothing AndAlso value.Length > 80 Then
                value = value.Substring(0, 80)
                changed = True
            End If
            value = PropertyModify("stdesc1", value)
            If value Is Nothing Then
                If Me._stdesc1 IsNot Nothing Then changed = True
            Else
                If Not value.Equals(Me._stdesc1) Then changed = True
            End If
            If changed Then
                Me._stdesc1 = value
                PropertyHasChanged("stdesc1")
            End If
        End Set
    End Property
    Private _stockno As Integer
    <DataMember()>
    Public Overridable Property stockno As Integer
        Get
            Return Me._stockno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("stockno", value)
            If _stockno <> value Then changed = True
            If changed Then
                Me._stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _useredit As Integer
    <DataMember()>
    Public Overridable Property useredit As Integer
        Get
            Return Me._useredit
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("useredit", value)
            If _useredit <> value Then changed = True
            If changed Then
                Me._useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Name-to-type map for the sixteen columns; it is rebuilt on each call, and its types must
    ''' agree with the casts in _FromDictionary, the reader calls and _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(16)
        d("backorderid") = GetType(Integer)
        d("branchno") = GetType(Integer)
        d("completed") = GetType(Integer)
        d("custno") = GetType(Integer)
        d("dateordered") = GetType(Date?)
        d("datepromised") = GetType(Integer)
        d("editdate") = GetType(Date?)
        d("empno") = GetType(Integer)
        d("nota") = GetType(String)
        d("orderno") = GetType(String)
        d("purchaseno") = GetType(Integer)
        d("qty") = GetType(Decimal)
        d("serverno") = GetType(Integer)
        d("stdesc1") = GetType(String)
        d("stockno") = GetType(Integer)
        d("useredit") = GetType(Integer)
        Return d
    End Function
    ''' <summary>
    ''' Overloads the base name with a shared entry point that supplies this class's field map to
    ''' the base SanitizeDictionary.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Assigns backing fields directly in the order below, so no PropertyModify, truncation,
    ''' clamping or change notification applies; if a cast throws partway through, the fields
    ''' already assigned keep their new values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Sanitizing is opt-in; without it each value must already be convertible by the cast for
        ' its field.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("backorderid", o) Then
            ' CInt converts rather than requiring a boxed Integer, so a Double 2.5 becomes 2
            ' (banker's rounding) and the string "7" becomes 7.
            If o Is DBNull.Value Then _backorderid = 0 Else _backorderid = CInt(o)
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then _branchno = 0 Else _branchno = CInt(o)
        End If
        If dict.TryGetValue("completed", o) Then
            If o Is DBNull.Value Then _completed = 0 Else _completed = CInt(o)
        End If
        If dict.TryGetValue("custno", o) Then
            If o Is DBNull.Value Then _custno = 0 Else _custno = CInt(o)
        End If
        If dict.TryGetValue("dateordered", o) Then
            ' DirectCast needs a boxed Date or Nothing here; a date held as a string throws
            ' InvalidCastException, unlike the CInt fields.
            If o Is DBNull.Value Then _dateordered = Nothing Else _dateordered = DirectCast(o, Date?)
        End If
        If dict.TryGetValue("datepromised", o) Then
            If o Is DBNull.Value Then _datepromised = 0 Else _datepromised = CInt(o)
        End If
        If dict.TryGetValue("editdate", o) Then
            If o Is DBNull.Value Then _editdate = Nothing Else _editdate = DirectCast(o, Date?)
        End If
        If dict.TryGetValue("empno", o) Then
            If o Is DBNull.Value Then _empno = 0 Else _empno = CInt(o)
        End If
        If dict.TryGetValue("nota", o) Then
            ' CStr applies no length limit, so text longer than 255 characters loads as-is.
            If o Is DBNull.Value Then _nota = Nothing Else _nota = CStr(o)
        End If
        If dict.TryGetValue("orderno", o) Then
            If o Is DBNull.Value Then _orderno = Nothing Else _orderno = CStr(o)
        End If
        If dict.TryGetValue("purchaseno", o) Then
            If o Is DBNull.Value Then _purchaseno = 0 Else _purchaseno = CInt(o)
        End If
        If dict.TryGetValue("qty", o) Then
            ' Not clamped here, unlike the qty setter and _FromSQLReader.
            If o Is DBNull.Value Then _qty = 0 Else _qty = CDec(o)
        End If
        If dict.TryGetValue("serverno", o) Then
            If o Is DBNull.Value Then _serverno = 0 Else _serverno = CInt(o)
        End If
        If dict.TryGetValue("stdesc1", o) Then
            If o Is DBNull.Value Then _stdesc1 = Nothing Else _stdesc1 = CStr(o)
        End If
        If dict.TryGetValue("stockno", o) Then
            If o Is DBNull.Value Then _stockno = 0 Else _stockno = CInt(o)
        End If
        If dict.TryGetValue("useredit", o) Then
            If o Is DBNull.Value Then _useredit = 0 Else _useredit = CInt(o)
        End If
    End Sub
    ''' <summary>
    ''' Values are boxed straight from the fields, so an empty date or string appears as Nothing
    ''' rather than DBNull; the result can be fed back to _FromDictionary, which reads those Nothing
    ''' values as empty.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(16)
        dict("backorderid") = Me._backorderid
        dict("branchno") = Me._branchno
        dict("completed") = Me._completed
        dict("custno") = Me._custno
        dict("dateordered") = Me._dateordered
        dict("datepromised") = Me._datepromised
        dict("editdate") = Me._editdate
        dict("empno") = Me._empno
        dict("nota") = Me._nota
        dict("orderno") = Me._orderno
        dict("purchaseno") = Me._purchaseno
        dict("qty") = Me._qty
        dict("serverno") = Me._serverno
        dict("stdesc1") = Me._stdesc1
        dict("stockno") = Me._stockno
        dict("useredit") = Me._useredit
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals and is built by the caller; a column absent from
    ''' it leaves that field at its current value, so partial selects only overwrite the columns
    ''' they return.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("backorderid", i) Then
            If reader.IsDBNull(i) Then _backorderid = 0 Else _backorderid = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then _branchno = 0 Else _branchno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("completed", i) Then
            If reader.IsDBNull(i) Then _completed = 0 Else _completed = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i) Then _custno = 0 Else _custno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("dateordered", i) Then
            ' GetDateTime returns a plain Date, which widens into the nullable field; only DBNull
            ' yields Nothing.
            If reader.IsDBNull(i) Then _dateordered = Nothing Else _dateordered = reader.GetDateTime(i)
        End If
        If colidx.TryGetValue("datepromised", i) Then
            If reader.IsDBNull(i) Then _datepromised = 0 Else _datepromised = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then _editdate = Nothing Else _editdate = reader.GetDateTime(i)
        End If
        If colidx.TryGetValue("empno", i) Then
            If reader.IsDBNull(i) Then _empno = 0 Else _empno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then _nota = Nothing Else _nota = reader.GetString(i)
        End If
        If colidx.TryGetValue("orderno", i) Then
            If reader.IsDBNull(i) Then _orderno = Nothing Else _orderno = reader.GetString(i)
        End If
        If colidx.TryGetValue("purchaseno", i) Then
            If reader.IsDBNull(i) Then _purchaseno = 0 Else _purchaseno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("qty", i) Then
            ' Math.Min caps only the upper end: a stored value above the precision-13, scale-4
            ' maximum loads as that maximum, while a value below the minimum is kept unchanged.
            If reader.IsDBNull(i) Then _qty = 0 Else _qty = Math.Min(reader.GetDecimal(i), Global.melredor.Main.MaxValuePrecisionScale(13, 4))
        End If
        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then _serverno = 0 Else _serverno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("stdesc1", i) Then
            If reader.IsDBNull(i) Then _stdesc1 = Nothing Else _stdesc1 = reader.GetString(i)
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then _stockno = 0 Else _stockno = reader.GetInt32(i)
        End If
        ' As with every column here, DBNull maps to 0, so a null useredit cannot be told apart
        ' from a stored 0 after loading.
        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then _useredit = 0 Else _useredit = reader.GetInt32(i)
        End If
    End Sub

End Class
End Namespace
