' Represents one earnings line of a payslip, stored in table EMP_PAYSLIP_EARNINGS with integer key
' pkno. Each property setter passes the incoming value through PropertyModify and calls
' PropertyHasChanged only when the stored value actually differs. Three nullable foreign keys
' (payslip, tax income code and GL account) each hold a lazily loaded linked object that the key
' setter clears and that the load and set methods fill or keep in step with the key. Rows arrive
' through _FromDictionary or _FromSQLReader, which write the backing fields directly and skip the
' setter rules and change notifications; _ToDictionary emits the same eight columns.
Imports melredor.Employee
Imports melredor.GL
Namespace DD.Employee


<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Emp_Payslip_Earnings
	Inherits DDbase

#Region "Class Setup"
	Public Sub New()
		MyBase.New()

	End Sub
	<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
		Get
			Return "EMP_PAYSLIP_EARNINGS"
		End Get
	End Property
	''' <summary>
	''' Reads and writes go through the pkno property rather than the field, so setting the key this
	''' way still runs PropertyModify and raises a change notification; the Object value is
	''' converted to Integer on assignment.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey As Object
		Get
			Return pkno
		End Get
		Set(value As Object)
			pkno = value
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "pkno"
		End Get
	End Property
	Public ReadOnly Property pkno_NiceID() As String
		Get
			Return pkno.ToString
		End Get
	End Property

#End Region


#Region "Property"
    Private _pkno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property pkno() As Integer
        Get
            Return _pkno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' The comparison uses the value returned by PropertyModify, not the raw argument, so a
            ' hook that rewrites the value decides whether a change is reported.
            value = PropertyModify("pkno", value)
            If _pkno <> value Then
                changed = True
            End If
            If changed = True Then
                _pkno = value
                PropertyHasChanged("pkno")
            End If
        End Set
    End Property
    Private _payslipno? As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property payslipno() As Integer?
        Get
            Return _payslipno
        End Get
        Set(ByVal value As Integer?)
            ' The zero check comes before PropertyModify, so 0 reaches the hook as Nothing and is
            ' stored as a null key.
            If value = 0 Then value = Nothing ' Prevent foerign key being SET to ID=0 (which is not-exists and throws error)

            Dim changed As Boolean = False
            value = PropertyModify("payslipno", value)
            If value Is Nothing Then
                If Not _payslipno Is Nothing Then
                    changed = True
                End If
            Else
                ' Equals on the nullable value also covers the case of a value being set while the
                ' old key is Nothing, because a value never equals an empty nullable.
                If Not value.Equals(_payslipno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing Then
                        ' The existence lookup runs only with a context, a non-null new key, no
                        ' load in progress and __checkForeignExists enabled; during a load, keys
                        ' are taken as given so reading rows needs no extra database queries.
                        If Not _ddx._loading And __checkForeignExists Then
                            If _ddx.Exists(Of melredor.Employee.Emp_Payslip)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMP_PAYSLIP #{0} Does Not Exist In Database [Emp_Payslip_Earnings]", value))
                        End If
                    End If
                End If
                ' Clearing the cached object before storing the new key stops the Payslip getter
                ' from returning an object for the old key.
                _Payslip = Nothing 'reset linked object 
                _payslipno = value
                PropertyHasChanged("payslipno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the loaded Emp_Payslip for _payslipno; it stays Nothing until loadPayslip or
    ''' setPayslip fills it and is cleared whenever the key changes.
    ''' </summary>
    Private _Payslip As melredor.Employee.Emp_Payslip = Nothing
	<System.ComponentModel.Browsable(True)> <System.Runtime.Serialization.IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Payslip() As melredor.Employee.Emp_Payslip
        Get
            ' A null key returns Nothing without trying a load. With __AutoLoad off, reading this
            ' before loadPayslip throws instead of returning a stale or missing object.
            If _payslipno Is Nothing Then Return Nothing
            If _Payslip Is Nothing Then
                If __AutoLoad = True Then
                    ' With no context set, loadPayslip returns quietly under __AutoLoad, so this
                    ' getter then returns Nothing even though the key is set.
                    loadPayslip()
                Else
                    Throw New Exception("Attempted to access Payslip before calling loadPayslip [EMP_PAYSLIP]")
                End If
            End If
            Return _Payslip
        End Get
    End Property
	Public ReadOnly Property payslipno_NiceID As String
        Get
            If payslipno Is Nothing Then Return Nothing
            Return payslipno.ToString()
        End Get
	End Property
    Public Function isloadedPayslip() As Boolean
        If _Payslip Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadPayslip()
        _Payslip = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when the loaded object already matches the key; cached
    ''' chooses LoadCached over Load. Without a context it throws unless __AutoLoad is on, in which
    ''' case it does nothing.
    ''' </summary>
    Public Sub loadPayslip(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ctx As MelreDorContext = Me._ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Return
            Else 
                Throw New Exception("_ddx DataContext not set - loadPayslip")
            End If
        End If

        If _payslipno Is Nothing Then
            _Payslip = Nothing
        Else
            If Not _Payslip Is Nothing Then
                If reload = False Then
                    If Not _Payslip Is Nothing Then
                        ' The early return applies only when reload is False and the object in
                        ' hand has the same key. For example, with key 7 and a loaded payslip
                        ' whose key is 7, no query runs, but after the key changes to 8 the object
                        ' is fetched again.
                        If _Payslip.__primarykey = _payslipno Then
                            Return
                        End If
                    End If
                End If
            End If
            If cached = True Then
                _Payslip = ctx.LoadCached(Of melredor.Employee.Emp_Payslip)(_payslipno)
            Else
                _Payslip = ctx.Load(Of melredor.Employee.Emp_Payslip)(_payslipno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the linked object and its key together, with no existence check, no PropertyModify and
    ''' no conversion of 0 to Nothing. The change flag starts True unless the same instance is
    ''' already loaded; it is then settled by comparing keys.
    ''' </summary>
    Public Sub setPayslip(ob As melredor.Employee.Emp_Payslip)
        Dim changed As Boolean
        If isloadedPayslip() Then
            If Payslip Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If
        ' The object reference is always replaced, even when no change is reported afterwards.
        _Payslip = ob
        If ob Is Nothing Then
            _payslipno = Nothing
        Else
            If Not _payslipno Is Nothing Then
                ' Matching keys clear the flag even for a different instance. For example, with
                ' key 5 loaded as object A, passing object B whose key is also 5 swaps in B but
                ' raises no notification.
                If _payslipno = ob.__primarykey Then
                    changed = False
                Else
                    ' The object's key is converted with Convert.ToInt32 because __primarykey is
                    ' typed Object.
                    _payslipno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                _payslipno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            PropertyHasChanged("payslipno")
        End If
    End Sub
    ''' <summary>
    ''' Tax income code key. It follows the same rules as payslipno: 0 becomes Nothing, existence is
    ''' checked against Emp_Taxincomecodes outside loading, and _Taxcode is cleared whenever the key
    ''' changes.
    ''' </summary>
    Private _taxcodeno? As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property taxcodeno() As Integer?
        Get
            Return _taxcodeno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing ' Prevent foerign key being SET to ID=0 (which is not-exists and throws error)

            Dim changed As Boolean = False
            value = PropertyModify("taxcodeno", value)
            If value Is Nothing Then
                If Not _taxcodeno Is Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_taxcodeno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing Then
                        If Not _ddx._loading And __checkForeignExists Then
                            If _ddx.Exists(Of melredor.Employee.Emp_Taxincomecodes)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMP_TAXINCOMECODES #{0} Does Not Exist In Database [Emp_Payslip_Earnings]", value))
                        End If
                    End If
                End If
                _Taxcode = Nothing 'reset linked object 
                _taxcodeno = value
                PropertyHasChanged("taxcodeno")
            End If
        End Set
    End Property
    Private _Taxcode As melredor.Employee.Emp_Taxincomecodes = Nothing
	<System.ComponentModel.Browsable(True)> <System.Runtime.Serialization.IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Taxcode() As melredor.Employee.Emp_Taxincomecodes
        Get
            ' A null key gives Nothing; otherwise the object is auto-loaded or, with __AutoLoad
            ' off, the getter throws if loadTaxcode has not been called.
            If _taxcodeno Is Nothing Then Return Nothing
            If _Taxcode Is Nothing Then
                If __AutoLoad = True Then
                    loadTaxcode()
                Else
                    Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
                End If
            End If
            Return _Taxcode
        End Get
    End Property
	Public ReadOnly Property taxcodeno_NiceID As String
        Get
            If taxcodeno Is Nothing Then Return Nothing
            Return taxcodeno.ToString()
        End Get
	End Property
    Public Function isloadedTaxcode() As Boolean
        If _Taxcode Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadTaxcode()
        _Taxcode = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadPayslip: a missing context is silent only under __AutoLoad, and the fetch
    ''' is skipped when the loaded object's key already equals _taxcodeno unless reload is set.
    ''' </summary>
    Public Sub loadTaxcode(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ctx As MelreDorContext = Me._ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Return
            Else 
                Throw New Exception("_ddx DataContext not set - loadTaxcode")
            End If
        End If

        If _taxcodeno Is Nothing Then
            _Taxcode = Nothing
        Else
            If Not _Taxcode Is Nothing Then
                If reload = False Then
                    If Not _Taxcode Is Nothing Then
                        If _Taxcode.__primarykey = _taxcodeno Then
                            Return
                        End If
                    End If
                End If
            End If
            If cached = True Then
                _Taxcode = ctx.LoadCached(Of melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
            Else
                _Taxcode = ctx.Load(Of melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps _Taxcode and _taxcodeno in step. A notification for taxcodeno is raised only when the
    ''' key actually changes, or when the object changes and no object was loaded before.
    ''' </summary>
    Public Sub setTaxcode(ob As melredor.Employee.Emp_Taxincomecodes)
        Dim changed As Boolean
        If isloadedTaxcode() Then
            If Taxcode Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If
        _Taxcode = ob
        If ob Is Nothing Then
            _taxcodeno = Nothing
        Else
            If Not _taxcodeno Is Nothing Then
                If _taxcodeno = ob.__primarykey Then
                    changed = False
                Else
                    _taxcodeno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                _taxcodeno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            PropertyHasChanged("taxcodeno")
        End If
    End Sub
    ''' <summary>
    ''' GL account key, handled like the other two foreign keys but checked against Glaccount in the
    ''' GL namespace.
    ''' </summary>
    Private _glaccno? As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property glaccno() As Integer?
        Get
            Return _glaccno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing ' Prevent foerign key being SET to ID=0 (which is not-exists and throws error)

            Dim changed As Boolean = False
            value = PropertyModify("glaccno", value)
            If value Is Nothing Then
                If Not _glaccno Is Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_glaccno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing Then
                        If Not _ddx._loading And __checkForeignExists Then
                            If _ddx.Exists(Of melredor.GL.Glaccount)(value) = False Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payslip_Earnings]", value))
                        End If
                    End If
                End If
                _Glacc = Nothing 'reset linked object 
                _glaccno = value
                PropertyHasChanged("glaccno")
            End If
        End Set
    End Property
    Private _Glacc As melredor.GL.Glaccount = Nothing
	<System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Glacc() As melredor.GL.Glaccount
        Get
            ' Returns Nothing for a null key; under __AutoLoad a missing context also yields
            ' Nothing, because loadGlacc returns without loading.
            If _glaccno Is Nothing Then Return Nothing
            If _Glacc Is Nothing Then
                If __AutoLoad = True Then
                    loadGlacc()
                Else
                    Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                End If
            End If
            Return _Glacc
        End Get
    End Property
	Public ReadOnly Property glaccno_NiceID As String
        Get
            If glaccno Is Nothing Then Return Nothing
            Return glaccno.ToString()
        End Get
	End Property
    Public Function isloadedGlacc() As Boolean
        If _Glacc Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadGlacc()
        _Glacc = Nothing
    End Sub
    ''' <summary>
    ''' Passing cached as True reads through LoadCached, which can return a shared instance rather
    ''' than a fresh fetch.
    ''' </summary>
    Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ctx As MelreDorContext = Me._ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Return
            Else 
                Throw New Exception("_ddx DataContext not set - loadGlacc")
            End If
        End If

        If _glaccno Is Nothing Then
            _Glacc = Nothing
        Else
            If Not _Glacc Is Nothing Then
                If reload = False Then
                    If Not _Glacc Is Nothing Then
                        If _Glacc.__primarykey = _glaccno Then
                            Return
                        End If
                    End If
                End If
            End If
            If cached = True Then
                _Glacc = ctx.LoadCached(Of melredor.GL.Glaccount)(_glaccno)
            Else
                _Glacc = ctx.Load(Of melredor.GL.Glaccount)(_glaccno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passing Nothing clears both the object and glaccno. A notification follows when an object
    ''' had been loaded or none had been loaded before.
    ''' </summary>
    Public Sub setGlacc(ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If isloadedGlacc() Then
            If Glacc Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If
        _Glacc = ob
        If ob Is Nothing Then
            _glaccno = Nothing
        Else
            If Not _glaccno Is Nothing Then
                If _glaccno = ob.__primarykey Then
                    changed = False
                Else
                    _glaccno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            Else
                _glaccno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            PropertyHasChanged("glaccno")
        End If
    End Sub
    Private _description As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If Not value Is Nothing Then
                ' Values longer than 255 characters are cut to their first 255. The truncation
                ' forces changed to True, so a notification fires even when the cut value equals
                ' what is already stored.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
            End If
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If Not _description Is Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_description) Then
                    changed = True
                End If
            End If
            If changed = True Then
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
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Out-of-range amounts are clamped to the bound computed for precision 12, scale 2,
            ' unless the context is loading, in which case the value passes through unchanged.
            ' Without a context the clamp always applies.
            If value > MaxValuePrecisionScale(12, 2) Then
                If Not _ddx Is Nothing Then
                    If Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                Else
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' The lower bound follows the same loading rule as the upper bound, so both checks
            ' skip clamping during a load and apply it otherwise.
            If value < MinValuePrecisionScale(12, 2) Then
                If Not _ddx Is Nothing Then
                    If Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                Else
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("amount", value)
            ' Decimal comparison ignores scale, so changing 10.0 to 10.00 reports no change and
            ' keeps the old value.
            If _amount <> value Then
                changed = True
            End If
            If changed = True Then
                _amount = value
                PropertyHasChanged("amount")
            End If
        End Set
    End Property
    Private _tag As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property tag() As String
        Get
            Return _tag
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Same 255-character truncation as description; the truncation alone is enough to
            ' trigger a change notification.
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
            End If
            value = PropertyModify("tag", value)
            If value Is Nothing Then
                If Not _tag Is Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_tag) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _tag = value
                PropertyHasChanged("tag")
            End If
        End Set
    End Property
    Private _nota As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Uses the same truncate-then-compare rule as tag and description.
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If Not _nota Is Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_nota) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

#End Region
#Region "Serialize"

	''' <summary>
	''' Maps field names to expected types for SanitizeDictionary. The linked-object names Payslip,
	''' Taxcode and Glacc are listed with the key type as well.
	''' </summary>
	Private shared Function _Fields() as Dictionary(Of String, Type)
		Dim dict As Dictionary(Of String, Type) = new Dictionary(Of String, Type)( 8 )

		dict("pkno") = GetType(Integer)
		dict("payslipno") = GetType(Integer?)
		dict("Payslip") = GetType(Integer?)
		dict("taxcodeno") = GetType(Integer?)
		dict("Taxcode") = GetType(Integer?)
		dict("glaccno") = GetType(Integer?)
		dict("Glacc") = GetType(Integer?)
		dict("description") = GetType(String)
		dict("amount") = GetType(Decimal)
		dict("tag") = GetType(String)
		dict("nota") = GetType(String)

		return dict
	End Function

	''' <summary>
	''' Filters or normalises an incoming dictionary against _Fields through the base
	''' SanitizeDictionary before any fields are assigned.
	''' </summary>
	Public shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		return SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Missing keys leave fields untouched, and DBNull clears them. Fields are assigned directly,
	''' so no truncation, clamping, existence check or notification happens, and cached linked
	''' objects are not reset.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize = True Then dict = _SanitizeDictionary(dict)
		Dim dictval As Object = Nothing
		' A DBNull key is stored as Nothing, which becomes 0 in the non-nullable Integer field.
		If dict.TryGetValue("pkno", dictval) Then
			If dictval Is DBNull.Value Then
				_pkno = Nothing
			Else
			' The Object value is converted to the field type on assignment, so a value of an
			' incompatible type throws here.
			_pkno = dictval
			End If
		End If
		If dict.TryGetValue("payslipno", dictval) Then
			If dictval Is DBNull.Value Then
				_payslipno = Nothing
			Else
			_payslipno = dictval
			End If
		End If
		If dict.TryGetValue("taxcodeno", dictval) Then
			If dictval Is DBNull.Value Then
				_taxcodeno = Nothing
			Else
			_taxcodeno = dictval
			End If
		End If
		If dict.TryGetValue("glaccno", dictval) Then
			If dictval Is DBNull.Value Then
				_glaccno = Nothing
			Else
			_glaccno = dictval
			End If
		End If
		If dict.TryGetValue("description", dictval) Then
			If dictval Is DBNull.Value Then
				_description = Nothing
			Else
			_description = dictval
			End If
		End If
		If dict.TryGetValue("amount", dictval) Then
			If dictval Is DBNull.Value Then
				' Assigning Nothing to the Decimal field stores 0, so a null amount reads back as
				' 0 and cannot be told apart from a real zero.
				_amount = Nothing
			Else
			_amount = dictval
			End If
		End If
		If dict.TryGetValue("tag", dictval) Then
			If dictval Is DBNull.Value Then
				_tag = Nothing
			Else
			_tag = dictval
			End If
		End If
		If dict.TryGetValue("nota", dictval) Then
			If dictval Is DBNull.Value Then
				_nota = Nothing
			Else
			_nota = dictval
			End If
		End If
	End Sub
	''' <summary>
	''' Writes the backing fields rather than the properties, so linked objects are never loaded;
	''' null keys appear as Nothing rather than DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As Dictionary(Of String, Object) = new Dictionary(Of String, Object)(8)
		dict("pkno") = _pkno
		dict("payslipno") = _payslipno
		dict("taxcodeno") = _taxcodeno
		dict("glaccno") = _glaccno
		dict("description") = _description
		dict("amount") = _amount
		dict("tag") = _tag
		dict("nota") = _nota
		Return dict
	End Function

	''' <summary>
	''' Only columns present in colidx are read, which allows partial selects. Column positions come
	''' from the caller's name-to-index map.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Int32))
		Dim idx As Int32 = Nothing
		If colidx.TryGetValue("pkno", idx) Then
			If reader.IsDBNull(idx) Then
			' A null key column becomes 0, because pkno is a non-nullable Integer.
			_pkno = Nothing
			Else
			_pkno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("payslipno", idx) Then
			If reader.IsDBNull(idx) Then
			_payslipno = Nothing
			Else
			_payslipno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("taxcodeno", idx) Then
			If reader.IsDBNull(idx) Then
			_taxcodeno = Nothing
			Else
			_taxcodeno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("glaccno", idx) Then
			If reader.IsDBNull(idx) Then
			_glaccno = Nothing
			Else
			_glaccno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("description", idx) Then
			If reader.IsDBNull(idx) Then
			_description = Nothing
			Else
			_description = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("amount", idx) Then
			If reader.IsDBNull(idx) Then
			_amount = Nothing
			Else
			' Only the upper bound is applied here; a stored value below the lower bound is kept
			' as read.
			_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("tag", idx) Then
			If reader.IsDBNull(idx) Then
			_tag = Nothing
			Else
			' GetString is used without truncation, so values longer than 255 characters from the
			' database are kept in full until the setter is used.
			_tag = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("nota", idx) Then
			If reader.IsDBNull(idx) Then
			_nota = Nothing
			Else
			' Reader assignments bypass the setters, so loading a row raises no change
			' notifications.
			_nota = reader.GetString(idx)
			End If
		End If
	End Sub


#End Region

End Class
End Namespace
