' Represents one row of the EMP_NORMAL_EARNINGS table as a DDbase entity. Each row holds an
' integer key, optional links to an employee, a tax income code and a GL account, a description
' and a decimal amount. Property setters normalise input, pass it through PropertyModify, check
' that referenced rows exist when a context is attached and not loading, and call
' PropertyHasChanged only when the stored value differs. Each link pairs a nullable ID field with
' an object that is loaded through the attached MelreDorContext on first access, by a loadX call,
' or assigned with setX, which keeps the ID in step. Rows come in through _FromSQLReader or
' _FromDictionary, which write fields directly and skip the setter rules, and go out through
' _ToDictionary.
Option Explicit On

Imports melredor.DD.Framework
Imports System.ComponentModel
Imports System.Collections.Generic

Namespace DD.Employee

<Serializable()> <System.Runtime.Serialization.DataContract()>
Public Class Emp_Normal_Earnings
    Inherits DDbase

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' Table name the base class works against; it must match the real table, since every
            ' load and save for this type is keyed on it.
            Return "EMP_NORMAL_EARNINGS"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            ' Exposes pkno as the generic key so base-class code can read it without knowing the
            ' concrete type; the setter converts with CInt, so a value that cannot convert to
            ' Integer throws there.
            Return pkno
        End Get
        Set(value As Object)
            pkno = CInt(value)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Column name paired with __primarykey; it must stay equal to the dictionary and
            ' reader key "pkno" used below.
            Return "pkno"
        End Get
    End Property

    Public ReadOnly Property pkno_NiceID() As String
        Get
            Return pkno.ToString
        End Get
    End Property

    Private _pkno As Integer
    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property pkno() As Integer
        Get
            Return _pkno
        End Get
        Set(value As Integer)
            Dim tempChanged As Boolean = False
            ' The value stored is whatever PropertyModify returns, not necessarily the caller's
            ' value, and the change test runs against that result, so a modification that yields
            ' the current key raises no change notification.
            value = CType(PropertyModify("pkno", value), Integer)
            If Me._pkno <> value Then
                tempChanged = True
            End If
            If tempChanged Then
                _pkno = value
                PropertyHasChanged("pkno")
            End If

        End Set
    End Property

    Private _employeeno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property employeeno() As Nullable(Of Integer)
        Get
            Return _employeeno
        End Get
        Set(value As Nullable(Of Integer))
            Dim tempChanged As Boolean = False
            ' Zero is treated the same as no value. Assigning 0 or Nothing both clear the link, so
            ' an ID of 0 can never be stored through this setter.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            value = CType(PropertyModify("employeeno", value), Nullable(Of Integer))
            If Not Nullable.Equals(value, Me._employeeno) Then
                tempChanged = True
            End If

            If tempChanged Then
                ' The existence check runs only for a real new ID with a context attached, and is
                ' skipped while the context is loading or when __checkForeignExists is off.
                ' Because it throws before any field is touched, a failed assignment leaves the
                ' old ID and cached object intact.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                    If Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Normal_Earnings]", value))
                        End If
                    End If
                End If
                ' Drops the cached Employee so the next access loads the row for the new ID rather
                ' than returning the object for the old one.
                _Employee = Nothing
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If

        End Set
    End Property
    Private _Employee As Global.melredor.Employee.Employees = Nothing
    ''' <summary>
    ''' String form of the ID for display; Nothing when there is no link, rather than an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property employeeno_NiceID() As String
        Get
            If employeeno Is Nothing Then Return Nothing
            Return employeeno.ToString
        End Get
    End Property

    <Newtonsoft.Json.JsonIgnoreAttribute()> <System.Runtime.Serialization.IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
        Get
            ' With no ID there is nothing to load, so Nothing is returned without touching the
            ' context or __AutoLoad.
            If Not _employeeno.HasValue Then Return Nothing

            If _Employee Is Nothing Then
                ' On a cache miss, auto-load fetches the row through loadEmployee. Without
                ' auto-load, callers must call loadEmployee first or this throws. If auto-load is
                ' on but no context is attached, loadEmployee returns silently and this getter
                ' returns Nothing.
                If __AutoLoad Then
                    loadEmployee()
                Else
                    Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return _Employee
        End Get
    End Property
    Public Function isloadedEmployee() As Boolean

        If _Employee Is Nothing Then Return False
        Return True

    End Function
    Public Sub unloadEmployee()

        _Employee = Nothing

    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch; cached selects ddx.LoadCached over ddx.Load. Without reload, an
    ''' already cached object whose key still equals _employeeno is kept and no query runs.
    ''' </summary>
    Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' With auto-load on, a missing context is not an error: the method returns and leaves
            ' _Employee as it was.
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadEmployee")
        End If

        If Not _employeeno.HasValue Then
            _Employee = Nothing
        Else
            ' The key comparison catches an object that no longer matches the ID, for example
            ' after _FromDictionary or _FromSQLReader changed _employeeno while the old object
            ' stayed cached.
            If reload OrElse _Employee Is Nothing OrElse Not _Employee.__primarykey = _employeeno Then
                If cached Then
                    _Employee = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
                Else
                    _Employee = ddx.Load(Of Global.melredor.Employee.Employees)(_employeeno)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Assigns the related object and ID together, with no existence check, since the object itself
    ''' is supplied. The change event depends on the ID, not the instance. If object A with key 5 is
    ''' loaded and a different instance B with key 5 is passed, tempChanged starts True but is reset
    ''' to False at the key match, so no event fires.
    ''' </summary>
    Public Sub setEmployee(ob As Global.melredor.Employee.Employees)

        ' Check if _Employee is loaded and needs to change
        Dim tempChanged As Boolean
        If isloadedEmployee() Then
            ' The object is already cached here, so while an ID is set the getter returns that
            ' instance and does not trigger a load.
            If Not Me.Employee Is ob Then
                tempChanged = True
            Else
                tempChanged = False
            End If
        Else
            tempChanged = True
        End If

        ' Set the _Employee object (so there is no reloading, even if ID need changing)
        _Employee = ob

        ' Set the _employeeno value as Nothing IF there is no object, otherwise change only if necessary.
        If ob Is Nothing Then
            ' Clearing with Nothing keeps tempChanged from the check above. If nothing was loaded,
            ' that flag is True, so an event fires even when the ID was already empty.
            _employeeno = Nothing
        ElseIf _employeeno IsNot Nothing AndAlso _employeeno = ob.__primarykey Then
            ' Same object. No change.
            tempChanged = False
        Else
            ' A new key is taken from the object, converted with CInt. Passing ob with key 9 while
            ' _employeeno is 4 sets it to 9 and raises the employeeno change.
            _employeeno = CInt(ob.__primarykey)
            tempChanged = True
        End If

        ' Trigger changed event if required.
        If tempChanged Then PropertyHasChanged("employeeno")

    End Sub

    Private _taxcodeno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property taxcodeno() As Nullable(Of Integer)
        Get
            Return _taxcodeno
        End Get
        Set(value As Nullable(Of Integer))
            Dim tempChanged As Boolean = False
            ' As with employeeno, 0 and Nothing both clear the tax code link before PropertyModify
            ' runs.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            value = CType(PropertyModify("taxcodeno", value), Nullable(Of Integer))
            If Not Nullable.Equals(value, Me._taxcodeno) Then
                tempChanged = True
            End If

            If tempChanged Then
                ' Same guarded existence check as employeeno, here against Emp_Taxincomecodes; a
                ' missing row throws before any state changes.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                    If Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Emp_Taxincomecodes)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMP_TAXINCOMECODES #{0} Does Not Exist In Database [Emp_Normal_Earnings]", value))
                        End If
                    End If
                End If
                ' Discards the cached tax code so Taxcode reloads for the new ID.
                _Taxcode = Nothing
                _taxcodeno = value
                PropertyHasChanged("taxcodeno")
            End If

        End Set
    End Property
    Private _Taxcode As Global.melredor.Employee.Emp_Taxincomecodes = Nothing
    Public ReadOnly Property taxcodeno_NiceID() As String
        Get
            If taxcodeno Is Nothing Then Return Nothing
            Return taxcodeno.ToString
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnoreAttribute()>
    Public Overridable ReadOnly Property Taxcode() As Global.melredor.Employee.Emp_Taxincomecodes
        Get
            ' Lazy access follows the same rules as Employee: no ID gives Nothing, a cache miss
            ' loads under __AutoLoad, and otherwise it throws.
            If Not _taxcodeno.HasValue Then Return Nothing

            If _Taxcode Is Nothing Then
                If __AutoLoad Then
                    loadTaxcode()
                Else
                    Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
                End If
            End If
            Return _Taxcode
        End Get
    End Property
    Public Function isloadedTaxcode() As Boolean

        If _Taxcode Is Nothing Then Return False
        Return True

    End Function
    Public Sub unloadTaxcode()

        _Taxcode = Nothing

    End Sub
    Public Sub loadTaxcode(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadTaxcode")
        End If

        If Not _taxcodeno.HasValue Then
            _Taxcode = Nothing
        Else
            ' A fresh fetch happens only on reload, an empty cache, or a cached object whose key
            ' differs from _taxcodeno.
            If reload OrElse _Taxcode Is Nothing OrElse Not _Taxcode.__primarykey = _taxcodeno Then
                If cached Then
                    _Taxcode = ddx.LoadCached(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
                Else
                    _Taxcode = ddx.Load(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
                End If
            End If
        End If

    End Sub
    Public Sub setTaxcode(ob As Global.melredor.Employee.Emp_Taxincomecodes)

        ' Check if _Taxcode is loaded and needs to change
        Dim tempChanged As Boolean
        If isloadedTaxcode() Then
            ' Reference comparison: an equal but distinct instance still counts as a change until
            ' the key check below resets it.
            If Not Taxcode Is ob Then
                tempChanged = True
            Else
                tempChanged = False
            End If
        Else
            tempChanged = True
        End If

        ' Set the _Taxcode object (so there is no reloading, even if ID need changing)
        _Taxcode = ob

        ' Set the _taxcodeno value as Nothing IF there is no object, otherwise change only if necessary.
        If ob Is Nothing Then
            _taxcodeno = Nothing
        ElseIf _taxcodeno IsNot Nothing AndAlso _taxcodeno = ob.__primarykey Then
            ' Same object. No change.
            tempChanged = False
        Else
            ' The ID follows the object's key, so a later loadTaxcode sees a match and does not
            ' query again.
            _taxcodeno = CInt(ob.__primarykey)
            tempChanged = True
        End If

        ' Trigger changed event if required.
        If tempChanged Then PropertyHasChanged("taxcodeno")

    End Sub

    Private _glaccno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property glaccno() As Nullable(Of Integer)
        Get
            Return _glaccno
        End Get
        Set(value As Nullable(Of Integer))
            Dim tempChanged As Boolean = False
            ' 0 and Nothing both clear the GL account link.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            value = CType(PropertyModify("glaccno", value), Nullable(Of Integer))
            If Not Nullable.Equals(value, Me._glaccno) Then
                tempChanged = True
            End If

            If tempChanged Then
                ' Existence is checked against Glaccount under the same context, loading and
                ' __checkForeignExists conditions as the other links.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                    If Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Normal_Earnings]", value))
                        End If
                    End If
                End If
                ' Discards the cached account so Glacc reloads for the new ID.
                _Glacc = Nothing
                _glaccno = value
                PropertyHasChanged("glaccno")
            End If

        End Set
    End Property
    Private _Glacc As Global.melredor.GL.Glaccount = Nothing
    Public ReadOnly Property glaccno_NiceID() As String
        Get
            If glaccno Is Nothing Then Return Nothing
            Return glaccno.ToString
        End Get
    End Property

    <Newtonsoft.Json.JsonIgnoreAttribute()> <System.Runtime.Serialization.IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Glacc() As Global.melredor.GL.Glaccount
        Get
            ' Same lazy-load rules as Employee and Taxcode, using loadGlacc.
            If Not _glaccno.HasValue Then Return Nothing

            If _Glacc Is Nothing Then
                If __AutoLoad Then
                    loadGlacc()
                Else
                    Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                End If
            End If
            Return _Glacc
        End Get
    End Property
    Public Function isloadedGlacc() As Boolean

        If _Glacc Is Nothing Then Return False
        Return True

    End Function
    Public Sub unloadGlacc()

        _Glacc = Nothing

    End Sub
    Public Sub loadGlacc(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGlacc")
        End If

        If Not _glaccno.HasValue Then
            _Glacc = Nothing
        Else
            ' Skips the query when the cached account already has the key in _glaccno, unless
            ' reload is set.
            If reload OrElse _Glacc Is Nothing OrElse Not _Glacc.__primarykey = _glaccno Then
                If cached Then
                    _Glacc = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_glaccno)
                Else
                    _Glacc = ddx.Load(Of Global.melredor.GL.Glaccount)(_glaccno)
                End If
            End If
        End If

    End Sub
    Public Sub setGlacc(ob As Global.melredor.GL.Glaccount)

        ' Check if _Glacc is loaded and needs to change
        Dim tempChanged As Boolean
        If isloadedGlacc() Then
            ' Reads through the Glacc getter, which returns the cached instance here because
            ' isloadedGlacc was True.
            If Not Glacc Is ob Then
                tempChanged = True
            Else
                tempChanged = False
            End If
        Else
            tempChanged = True
        End If

        ' Set the _Glacc object (so there is no reloading, even if ID need changing)
        _Glacc = ob

        ' Set the _glaccno value as Nothing IF there is no object, otherwise change only if necessary.
        If ob Is Nothing Then
            _glaccno = Nothing
        ElseIf _glaccno IsNot Nothing AndAlso _glaccno = ob.__primarykey Then
            ' Same object. No change.
            tempChanged = False
        Else
            ' Adopts the object's key as the ID with CInt, marking a change that fires the glaccno
            ' event below.
            _glaccno = CInt(ob.__primarykey)
            tempChanged = True
        End If

        ' Trigger changed event if required.
        If tempChanged Then PropertyHasChanged("glaccno")

    End Sub

    Private _description As String
    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim tempChanged As Boolean = False
            ' Longer strings are cut to their first 255 characters. A 300-character value keeps
            ' characters 0 to 254, and truncation alone marks the value as changed, so the event
            ' fires even if the truncated text equals the stored text.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                tempChanged = True
            End If
            value = CType(PropertyModify("description", value), String)
            ' A Nothing value is a change only if text was stored; otherwise the test uses
            ' String.Equals, which is case-sensitive and ordinal.
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    tempChanged = True
                End If
            ElseIf Not value.Equals(_description) Then
                tempChanged = True
            End If

            If tempChanged Then
                _description = value
                PropertyHasChanged("description")
            End If

        End Set
    End Property

    Private _amount As Decimal
    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property amount() As Decimal
        Get
            Return _amount
        End Get
        Set(value As Decimal)
            Dim tempChanged As Boolean = False
            ' Out-of-range values are clamped to the bounds MaxValuePrecisionScale and
            ' MinValuePrecisionScale give for precision 12, scale 2. Clamping is skipped while the
            ' context is loading, so loaded values are stored as read.
            If value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(12, 2)
            value = CType(PropertyModify("amount", value), Decimal)
            ' Compares after clamping and PropertyModify, so setting a too-large amount twice
            ' raises a change only the first time.
            If Me._amount <> value Then
                tempChanged = True
            End If

            If tempChanged Then
                _amount = value
                PropertyHasChanged("amount")
            End If

        End Set
    End Property


#Region "DICTIONARY_FNS"
    ''' <summary>
    ''' Maps each accepted dictionary key to its type for sanitising. The navigation names Employee,
    ''' Taxcode and Glacc are listed alongside the ID columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim dict As New Dictionary(Of String, System.Type)(6)
        dict.Add("pkno", GetType(Integer))
        dict.Add("employeeno", GetType(Nullable(Of Integer)))
        dict.Add("Employee", GetType(Nullable(Of Integer)))
        dict.Add("taxcodeno", GetType(Nullable(Of Integer)))
        dict.Add("Taxcode", GetType(Nullable(Of Integer)))
        dict.Add("glaccno", GetType(Nullable(Of Integer)))
        dict.Add("Glacc", GetType(Nullable(Of Integer)))
        dict.Add("description", GetType(String))
        dict.Add("amount", GetType(Decimal))
        Return dict
    End Function
    Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Passes this type's field map and the input to DDbase.SanitizeDictionary and returns its
        ' result unchanged.
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes backing fields directly, bypassing PropertyModify, the zero-to-Nothing rule,
    ''' existence checks, truncation, clamping and change events. Only keys present in the
    ''' dictionary are touched. Cached Employee, Taxcode and Glacc objects are left in place; the
    ''' loadX methods reload once their keys differ from the new IDs.
    ''' </summary>
    Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Only does sanitization if requested.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim tempC As Object = Nothing
        If dict.TryGetValue("pkno", tempC) Then
            If (TypeOf tempC Is DBNull) Then
                ' DBNull maps to Nothing; for the Integer key this stores 0.
                _pkno = Nothing
            Else
                _pkno = CInt(tempC)
            End If
        End If
        If dict.TryGetValue("employeeno", tempC) Then
            If (TypeOf tempC Is DBNull) Then
                _employeeno = Nothing
            Else
                ' A non-DBNull value is converted to a nullable integer; a value that cannot
                ' convert throws here.
                _employeeno = CType(tempC, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("taxcodeno", tempC) Then
            If (TypeOf tempC Is DBNull) Then
                _taxcodeno = Nothing
            Else
                _taxcodeno = CType(tempC, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("glaccno", tempC) Then
            If (TypeOf tempC Is DBNull) Then
                _glaccno = Nothing
            Else
                _glaccno = CType(tempC, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", tempC) Then
            If (TypeOf tempC Is DBNull) Then
                _description = Nothing
            Else
                ' No length limit is applied here, unlike the description setter.
                _description = CStr(tempC)
            End If
        End If
        If dict.TryGetValue("amount", tempC) Then
            If (TypeOf tempC Is DBNull) Then
                ' For the Decimal field, Nothing stores 0.
                _amount = Nothing
            Else
                _amount = CDec(tempC)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Emits only the six stored columns under the same keys _FromDictionary reads, so output can
    ''' be fed back in. Empty links appear as Nothing, not DBNull, and the navigation objects are
    ''' never included.
    ''' </summary>
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(6)
        dict.Add("pkno", _pkno)
        dict.Add("employeeno", _employeeno)
        dict.Add("taxcodeno", _taxcodeno)
        dict.Add("glaccno", _glaccno)
        dict.Add("description", _description)
        dict.Add("amount", _amount)
        Return dict
    End Function
#End Region

#Region "DB_FNS"
    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns missing from it are skipped, so a query
    ''' selecting only some columns updates just those fields and leaves the rest as they were.
    ''' </summary>
    Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim tempOrdinal As Integer = 0
        If colidx.TryGetValue("pkno", tempOrdinal) Then
            If reader.IsDBNull(tempOrdinal) Then
                _pkno = Nothing
            Else
                _pkno = reader.GetInt32(tempOrdinal)
            End If
        End If
        If colidx.TryGetValue("employeeno", tempOrdinal) Then
            If reader.IsDBNull(tempOrdinal) Then
                _employeeno = Nothing
            Else
                ' Link IDs are read as Int32 and stored as given; a 0 from the database is kept,
                ' unlike in the setters.
                _employeeno = reader.GetInt32(tempOrdinal)
            End If
        End If
        If colidx.TryGetValue("taxcodeno", tempOrdinal) Then
            If reader.IsDBNull(tempOrdinal) Then
                _taxcodeno = Nothing
            Else
                _taxcodeno = reader.GetInt32(tempOrdinal)
            End If
        End If
        If colidx.TryGetValue("glaccno", tempOrdinal) Then
            If reader.IsDBNull(tempOrdinal) Then
                _glaccno = Nothing
            Else
                _glaccno = reader.GetInt32(tempOrdinal)
            End If
        End If
        If colidx.TryGetValue("description", tempOrdinal) Then
            If reader.IsDBNull(tempOrdinal) Then
                _description = Nothing
            Else
                ' Stored as read, without the 255-character truncation the setter applies.
                _description = reader.GetString(tempOrdinal)
            End If
        End If
        If colidx.TryGetValue("amount", tempOrdinal) Then
            If reader.IsDBNull(tempOrdinal) Then
                _amount = Nothing
            Else
                ' Values above the precision 12, scale 2 maximum are clamped down on read; smaller
                ' values pass through unchanged.
                _amount = Math.Min(reader.GetDecimal(tempOrdinal), MaxValuePrecisionScale(12, 2))
            End If
        End If
    End Sub
#End Region

End Class

End Namespace
