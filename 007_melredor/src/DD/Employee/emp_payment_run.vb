' Holds one row of the EMP_PAYMENT_RUN table: a key, three optional dates, two optional foreign
' keys, a processed flag and a note. Each public setter passes the incoming value through
' PropertyModify, stores it only when it really differs, and then reports the change with
' PropertyHasChanged. The two foreign keys (ajno and payglaccno) each back a lazily loaded object
' that is fetched through the _ddx context. That object is cached until its key changes or it is
' unloaded. Rows come in through _FromDictionary or _FromSQLReader and go out through
' _ToDictionary, and all three work directly on the backing fields.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json
Namespace DD.Employee
''' <summary>
''' Only the members marked DataMember are written by data-contract serialization. The Aj and
''' Payglacc objects are also marked IgnoreDataMember and JsonIgnore, so only their numeric keys are
''' serialized.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class Emp_Payment_Run
        Inherits DDBase
        Public Sub New()
        End Sub
        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_PAYMENT_RUN"
            End Get
        End Property
        ''' <summary>
        ''' Maps the base class's generic key onto paymentrunno. The setter uses CInt, so a boxed
        ''' "12" becomes 12, 2.5 rounds to 2, and text that is not numeric throws
        ''' InvalidCastException.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides Property __primarykey() As Object
            Get
                Return paymentrunno
            End Get
            Set
                paymentrunno = CInt(value)
            End Set
        End Property
        ''' <summary>
        ''' Must name the same column that __primarykey reads and writes.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                return "paymentrunno"
            End Get
        End Property
    ''' <summary>
    ''' Plain string form of the key, so 42 gives "42". Unlike the nullable NiceID properties, this
    ''' never returns Nothing, because the key is a non-nullable integer that defaults to 0.
    ''' </summary>
    Public ReadOnly Property paymentrunno_NiceID() As String
        Get
                Return paymentrunno.ToString()
        End Get
    End Property
        Private _paymentrunno As Integer
        <DataMember()> _
        Public Overridable Property paymentrunno() As Integer
            Get
                Return _paymentrunno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' PropertyModify may replace the value, so the comparison below is made against
                ' what it returns, not against what the caller passed.
                value = PropertyModify("paymentrunno", value)
                ' Setting the current value again raises no change notification.
                If _paymentrunno <> value Then
                    changed = True
                End If
                If changed Then
                    _paymentrunno = value
                    PropertyHasChanged("paymentrunno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The fromdate, todate and paydate setters follow the same pattern.
        ''' </summary>
        Private _fromdate As System.Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property fromdate() As System.Nullable(Of DateTime)
            Get
                Return _fromdate
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("fromdate", value)
                ' When both values are null there is no change. When only the new value is null,
                ' clearing the field counts as a change.
                If value Is Nothing Then
                    If _fromdate IsNot Nothing Then
                        changed = True
                    End If
                Else
                    ' Equals compares the full DateTime, including the time part. So the same day
                    ' at a different time still counts as a change.
                    If Not value.Equals(_fromdate) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _fromdate = value
                    PropertyHasChanged("fromdate")
                End If
            End Set
        End Property
        Private _todate As System.Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property todate() As System.Nullable(Of DateTime)
            Get
                Return _todate
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("todate", value)
                If value Is Nothing Then
                    If _todate IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_todate) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _todate = value
                    PropertyHasChanged("todate")
                End If
            End Set
        End Property
        Private _paydate As System.Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property paydate() As System.Nullable(Of DateTime)
            Get
                Return _paydate
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("paydate", value)
                If value Is Nothing Then
                    If _paydate IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_paydate) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _paydate = value
                    PropertyHasChanged("paydate")
                End If
            End Set
        End Property
        Private _ajno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property ajno() As System.Nullable(Of Integer)
            Get
                Return _ajno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim changed As Boolean = False
                ' A key of 0 is turned into Nothing before anything else runs, so 0 and null both
                ' mean "no reference". For example, setting 0 when the field is already Nothing
                ' raises no notification.
                If Nullable.Equals(value, 0) Then
                    value = Nothing
                End If
                value = PropertyModify("ajno", value)
                If value Is Nothing Then
                    If _ajno IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_ajno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    ' The existence lookup runs only when a context is attached, the value is not
                    ' null, the context is not loading, and __checkForeignExists is set. If the
                    ' row is not found, the exception is thrown before any field is touched, so
                    ' the old key stays in place.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso _
				Not _ddx._loading And __checkForeignExists AndAlso _
				Not _ddx.Exists(Of Global.melredor.GL.Gl_Adjustmentjournal)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("GL_ADJUSTMENTJOURNAL #{0} Does Not Exist In Database [Emp_Payment_Run]", value))
                    End If
                    ' Drops the cached object so that the next access to Aj fetches the row for
                    ' the new key instead of returning the old one.
                    _Aj = Nothing
                    _ajno = value
                    PropertyHasChanged("ajno")
                End If
            End Set
        End Property
        Private _Aj As Global.melredor.GL.Gl_Adjustmentjournal = Nothing
        <JsonIgnore()> _
        <Browsable(True)> _
        <IgnoreDataMember()> _
        Public Overridable ReadOnly Property Aj() As Global.melredor.GL.Gl_Adjustmentjournal
            Get
                ' A null key returns Nothing without going near the context. With an empty cache,
                ' __AutoLoad triggers a load, and otherwise an exception is thrown, so callers
                ' that do not use autoload must call loadAj first. Under autoload with no context,
                ' loadAj returns quietly, so this getter can return Nothing even when ajno has a
                ' value.
                If _ajno Is Nothing Then
                    Return Nothing
                End If
                If _Aj Is Nothing Then
                    If __AutoLoad Then
                        loadAj()
                    Else
                        Throw New Exception("Attempted to access Aj before calling loadAj [GL_ADJUSTMENTJOURNAL]")
                    End If
                End If
                Return _Aj
            End Get
        End Property
    ''' <summary>
    ''' Returns Nothing rather than an empty string when there is no key, so callers can tell "no
    ''' reference" apart from a key.
    ''' </summary>
    Public ReadOnly Property ajno_NiceID() As String
        Get
                If Not ajno.HasValue Then
                    Return Nothing
                End If
                Return ajno.ToString()
        End Get
    End Property
        ''' <summary>
        ''' Checks only the cache field. It does not check whether the cached object still matches
        ''' _ajno.
        ''' </summary>
        Public Function isloadedAj() As Boolean
            If _Aj Is Nothing Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Clears only the cached object and keeps _ajno, so the next access to Aj loads the row
        ''' again.
        ''' </summary>
        Public Sub unloadAj()
            _Aj = Nothing
        End Sub
        ''' <summary>
        ''' With autoload on and no context, this returns silently; without autoload, the missing
        ''' context throws. A null key clears the cache. reload forces a fetch, and cached chooses
        ''' LoadCached instead of Load.
        ''' </summary>
        Public Sub loadAj(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim mydc = _ddx
            If mydc Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadAj")
                End If
            End If
            If Not _ajno.HasValue Then
                _Aj = Nothing
                Return
            End If
            ' A fetch also happens when the cached object's key has drifted from _ajno. For
            ' example, if _ajno is 7 but the cached object's key is 5, the row for 7 is loaded.
            If _Aj Is Nothing OrElse reload OrElse _Aj.__primarykey <> _ajno Then
                If cached Then
                    _Aj = mydc.LoadCached(Of Global.melredor.GL.Gl_Adjustmentjournal)(_ajno)
                Else
                    _Aj = mydc.Load(Of Global.melredor.GL.Gl_Adjustmentjournal)(_ajno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the object and the key together without going through the ajno setter. This skips
        ''' PropertyModify, the zero-to-null rule and the existence check, but the notification is
        ''' still raised under the name "ajno".
        ''' </summary>
        Public Sub setAj(ob As Global.melredor.GL.Gl_Adjustmentjournal)
            Dim changed As Boolean
            If isloadedAj() Then
                changed = If([Aj] Is ob, False, True)
            Else
                changed = True
            End If
            _Aj = ob
            ' Passing Nothing clears the key, and in every case it leaves changed as True. So
            ' clearing always notifies, even when no key was set beforehand.
            If ob Is Nothing Then
                _ajno = Nothing
            Else
                ' If the new object's key equals the current _ajno, no notification is raised even
                ' when it is a different instance. For example, with _ajno = 5, an object with key
                ' 5 changes nothing, while an object with key 9 sets _ajno to 9 and notifies.
                If _ajno IsNot Nothing AndAlso _ajno = ob.__primarykey Then
                    changed = False
                Else
                    _ajno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("ajno")
            End If
        End Sub
        Private _payglaccno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property payglaccno() As System.Nullable(Of Integer)
            Get
                Return _payglaccno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim changed As Boolean = False
                ' Like ajno, a zero account number is stored as Nothing before PropertyModify sees
                ' it.
                If Nullable.Equals(value, 0) Then
                    value = Nothing
                End If
                value = PropertyModify("payglaccno", value)
                If value Is Nothing Then
                    If _payglaccno IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_payglaccno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    ' This applies the same conditional existence check as ajno, here against the
                    ' Glaccount rows.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso _
				Not _ddx._loading And __checkForeignExists AndAlso _
				Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payment_Run]", value))
                    End If
                    ' This clears the cached account so that Payglacc reloads it for the new key.
                    _Payglacc = Nothing
                    _payglaccno = value
                    PropertyHasChanged("payglaccno")
                End If
            End Set
        End Property
        Private _Payglacc As Global.melredor.GL.Glaccount = Nothing
        <IgnoreDataMember> _
        <JsonIgnore()> _
        <Browsable(True)> _
        Public Overridable ReadOnly Property Payglacc() As Global.melredor.GL.Glaccount
            Get
                ' This works like the Aj getter. A null key gives Nothing, and an empty cache
                ' either autoloads or throws, depending on __AutoLoad.
                If _payglaccno Is Nothing Then
                    Return Nothing
                End If
                If _Payglacc Is Nothing Then
                    If __AutoLoad Then
                        loadPayglacc()
                    Else
                        Throw New Exception("Attempted to access Payglacc before calling loadPayglacc [GLACCOUNT]")
                    End If
                End If
                Return _Payglacc
            End Get
        End Property
    ''' <summary>
    ''' Returns Nothing rather than an empty string when no account key is set.
    ''' </summary>
    Public ReadOnly Property payglaccno_NiceID() As String
        Get
                If Not payglaccno.HasValue Then
                    Return Nothing
                End If
                Return payglaccno.ToString()
        End Get
    End Property
        Public Function isloadedPayglacc() As Boolean
            If _Payglacc Is Nothing Then
                Return False
            End If
            Return True
        End Function
        Public Sub unloadPayglacc()
            _Payglacc = Nothing
        End Sub
        ''' <summary>
        ''' This follows the same rules as loadAj: a silent return or an exception when there is no
        ''' context, a cleared cache when there is no key, and a fetch when the cache is empty, a
        ''' reload is asked for, or the cached key differs.
        ''' </summary>
        Public Sub loadPayglacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim mydc = _ddx
            If mydc Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadPayglacc")
                End If
            End If
            If Not _payglaccno.HasValue Then
                _Payglacc = Nothing
                Return
            End If
            If _Payglacc Is Nothing OrElse reload OrElse _Payglacc.__primarykey <> _payglaccno Then
                If cached Then
                    _Payglacc = mydc.LoadCached(Of Global.melredor.GL.Glaccount)(_payglaccno)
                Else
                    _Payglacc = mydc.Load(Of Global.melredor.GL.Glaccount)(_payglaccno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the account object and key together while skipping the setter's checks. As with
        ''' setAj, a matching key suppresses the notification and passing Nothing always notifies.
        ''' </summary>
        Public Sub setPayglacc(ob As Global.melredor.GL.Glaccount)
            Dim changed As Boolean
            If isloadedPayglacc() Then
                changed = If([Payglacc] Is ob, False, True)
            Else
                changed = True
            End If
            _Payglacc = ob
            If ob Is Nothing Then
                _payglaccno = Nothing
            Else
                If _payglaccno IsNot Nothing AndAlso _payglaccno = ob.__primarykey Then
                    changed = False
                Else
                    _payglaccno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("payglaccno")
            End If
        End Sub
        Private _processed As Boolean
        <DataMember()> _
        Public Overridable Property processed() As Boolean
            Get
                Return _processed
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                ' processed is non-nullable, so it is False until it is set or loaded.
                value = PropertyModify("processed", value)
                If _processed <> value Then
                    changed = True
                End If
                If changed Then
                    _processed = value
                    PropertyHasChanged("processed")
                End If
            End Set
        End Property
        Private _nota As String
        <DataMember()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Text longer than 255 characters is cut before PropertyModify runs, so a
                ' 300-character string is stored as its first 255. Cutting the text sets changed
                ' to True by itself, so a notification follows even when the shortened text equals
                ' the stored one.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("nota", value)
                If value Is Nothing Then
                    If _nota IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_nota) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Builds a new name-to-type map on every call. The map is passed to SanitizeDictionary. It
        ''' includes the navigation names Aj and Payglacc, each typed Integer?, alongside the column
        ''' names.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim ret As New Dictionary(Of String, Type)(8)
            ret("paymentrunno") = GetType(Integer)
            ret("fromdate") = GetType(DateTime?)
            ret("todate") = GetType(DateTime?)
            ret("paydate") = GetType(DateTime?)
            ret("ajno") = GetType(Integer?)
            ret("Aj") = GetType(Integer?)
            ret("payglaccno") = GetType(Integer?)
            ret("Payglacc") = GetType(Integer?)
            ret("processed") = GetType(Boolean)
            ret("nota") = GetType(String)
            Return ret
        End Function
        ''' <summary>
        ''' Applies the shared SanitizeDictionary helper using this class's field map.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Writes straight to the backing fields, so PropertyModify, the zero-to-null rule,
        ''' truncation, existence checks and change notifications are all skipped. A key missing
        ''' from the dictionary leaves that field as it was, and DBNull becomes 0, False or Nothing
        ''' as the field's type requires.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing
            If dict.TryGetValue("paymentrunno", val) Then
                If val Is DBNull.Value Then
                    _paymentrunno = 0
                Else
                    _paymentrunno = CInt(val)
                End If
            End If
            If dict.TryGetValue("fromdate", val) Then
                If val Is DBNull.Value Then
                    _fromdate = Nothing
                Else
                    ' DirectCast needs a boxed DateTime or Nothing here. A date given as a string
                    ' throws InvalidCastException, unless sanitizing has already converted it.
                    _fromdate = DirectCast(val, DateTime?)
                End If
            End If
            If dict.TryGetValue("todate", val) Then
                If val Is DBNull.Value Then
                    _todate = Nothing
                Else
                    _todate = DirectCast(val, DateTime?)
                End If
            End If
            If dict.TryGetValue("paydate", val) Then
                If val Is DBNull.Value Then
                    _paydate = Nothing
                Else
                    _paydate = DirectCast(val, DateTime?)
                End If
            End If
            If dict.TryGetValue("ajno", val) Then
                If val Is DBNull.Value Then
                    _ajno = Nothing
                Else
                    ' DirectCast needs a boxed Int32. A boxed Long or Decimal throws, whereas
                    ' paymentrunno above uses CInt and converts.
                    _ajno = DirectCast(val, Integer?)
                End If
            End If
            ' The cached _Aj and _Payglacc objects are not cleared here, even when their keys
            ' change.
            If dict.TryGetValue("payglaccno", val) Then
                If val Is DBNull.Value Then
                    _payglaccno = Nothing
                Else
                    _payglaccno = DirectCast(val, Integer?)
                End If
            End If
            If dict.TryGetValue("processed", val) Then
                If val Is DBNull.Value Then
                    _processed = False
                Else
                    _processed = CBool(val)
                End If
            End If
            If dict.TryGetValue("nota", val) Then
                If val Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CStr(val)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Exports the raw fields, with nulls as Nothing rather than DBNull, and leaves out the
        ''' navigation objects. Feeding the result back into _FromDictionary restores the same field
        ''' values.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim ret = New Dictionary(Of String, Object)(8)
            ret("paymentrunno") = _paymentrunno
            ret("fromdate") = _fromdate
            ret("todate") = _todate
            ret("paydate") = _paydate
            ret("ajno") = _ajno
            ret("payglaccno") = _payglaccno
            ret("processed") = _processed
            ret("nota") = _nota
            Return ret
        End Function
        ''' <summary>
        ''' colidx maps column names to reader ordinals, so a column the query did not select is
        ''' skipped and its field keeps its current value. Like _FromDictionary, this bypasses the
        ''' setters and their notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("paymentrunno", idx) Then
                If reader.IsDBNull(idx) Then
                    _paymentrunno = 0
                Else
                    ' GetInt32, GetDateTime, GetBoolean and GetString do not convert between
                    ' types, so each column must come back as an int, datetime, bit or string
                    ' value. Otherwise the reader throws.
                    _paymentrunno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("fromdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _fromdate = Nothing
                Else
                    _fromdate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("todate", idx) Then
                If reader.IsDBNull(idx) Then
                    _todate = Nothing
                Else
                    _todate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("paydate", idx) Then
                If reader.IsDBNull(idx) Then
                    _paydate = Nothing
                Else
                    _paydate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("ajno", idx) Then
                If reader.IsDBNull(idx) Then
                    _ajno = Nothing
                Else
                    _ajno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("payglaccno", idx) Then
                If reader.IsDBNull(idx) Then
                    _payglaccno = Nothing
                Else
                    _payglaccno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("processed", idx) Then
                If reader.IsDBNull(idx) Then
                    _processed = False
                Else
                    _processed = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class
End Namespace
