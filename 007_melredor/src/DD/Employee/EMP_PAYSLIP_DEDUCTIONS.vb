' Represents one deduction row of table EMP_PAYSLIP_DEDUCTIONS on top of DDbase: an integer key,
' three nullable foreign keys (payslip, tax/income code, GL account) each paired with a lazily
' loaded related object, and description, amount, tag and nota columns. Property setters pass each
' value through PropertyModify, normalise it (zero foreign keys become Nothing, strings are cut to
' 255 characters, amount is clamped to a 12,2 range), check foreign keys against the database
' through _ddx, and raise PropertyHasChanged only on a real change. _FromDictionary and
' _FromSQLReader write the backing fields directly, so they skip all of that. Related objects come
' from _ddx.Load or LoadCached, either on demand when __AutoLoad is set or after an explicit load
' call.
Imports melredor.Extensions

Namespace DD.Employee

  ''' <summary>
  ''' Only members marked DataMember are serialized; the base metadata and navigation properties are
  ''' excluded, so a deserialized instance carries keys but no loaded related objects.
  ''' </summary>
  <Serializable>
  <System.Runtime.Serialization.DataContract()>
  Public Class Emp_Payslip_Deductions
    Inherits melredor.DDbase

#Region " Base Properties "
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __table As String
			Get
				' Table name that DDbase uses when persisting this entity.
				Return "EMP_PAYSLIP_DEDUCTIONS"
			End Get
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides Property __primarykey As Object
			Get
				' __primarykey is a view onto pkno, so assigning it goes through the pkno setter,
				' including PropertyModify and change notification.
				Return pkno
			End Get
			Set(value As Object)
				pkno = value
			End Set
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "pkno"
			End Get
		End Property
		''' <summary>
		''' Text form of the key; pkno is never null, so this always yields a number string.
		''' </summary>
		Public ReadOnly Property pkno_NiceID As String
			Get
				Return pkno.ToString
			End Get
		End Property
#End Region

#Region " Field Properties "
		Dim _pkno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property pkno As Integer
      Get
        Return _pkno
      End Get
      Set(value As Integer)
        Dim Mod_NeedsUpdate As Boolean = False

        'Modify
        Dim newValue = Me.PropertyModify("pkno", value)
        value = newValue

        ' Notification is raised only when the key really differs, so assigning the same value
        ' twice raises one event at most.
        If _pkno <> value Then Mod_NeedsUpdate = True
        If Mod_NeedsUpdate Then
          _pkno = value
          PropertyHasChanged("pkno")
        End If
      End Set
    End Property

		Dim _payslipno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property payslipno As System.Nullable(Of Integer)
      Get
        Return _payslipno
      End Get
      Set(value As System.Nullable(Of Integer))
        ' Zero means no payslip: assigning 0 stores Nothing, so a zero key is never kept or
        ' checked against the database.
        If value.HasValue AndAlso value = 0 Then value = Nothing

        Dim Mod_NeedsUpdate As Boolean = False

        'Modify
        Dim newValue = Me.PropertyModify("payslipno", value)
        value = newValue

        ' Both null means no change; one null, or two different numbers, counts as a change.
        If (Not value.HasValue) AndAlso Not _payslipno.HasValue Then
          'No change
        ElseIf (Not value.HasValue) OrElse (Not _payslipno.HasValue) OrElse (Not value.Equals(_payslipno)) Then
          Mod_NeedsUpdate = True
        End If

        If Mod_NeedsUpdate Then
          'Check foreign key
          If Not _ddx Is Nothing Then
						' The existence check runs only with a data context, a non-null value,
						' _ddx not loading and __checkForeignExists set; otherwise any number is
						' accepted.
						If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Emp_Payslip)(value) Then
              ' Thrown before any field is touched, so a missing payslip leaves both the key and
              ' the cached object as they were.
              Throw New DatabaseNotFoundException(String.Format("EMP_PAYSLIP #{0} Does Not Exist In Database [Emp_Payslip_Deductions]", value))
            End If
          End If
          ' Dropping the cached object makes the next Payslip access or loadPayslip fetch the row
          ' for the new key.
          _Payslip = Nothing
          _payslipno = value
          PropertyHasChanged("payslipno")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Cached related payslip; Nothing means either no key or not loaded yet.
    ''' </summary>
    Dim _Payslip As Global.melredor.Employee.Emp_Payslip = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()>
		<Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Payslip As Global.melredor.Employee.Emp_Payslip
      Get
        ' Without a key there is nothing to load, whatever __AutoLoad says.
        If Not _payslipno.HasValue Then
          Return Nothing
        End If
        If _Payslip Is Nothing Then
          ' With __AutoLoad, loadPayslip may still leave _Payslip Nothing (no _ddx), so the getter
          ' can return Nothing even though a key is set.
          If __AutoLoad Then
            loadPayslip()
          Else
            ' Without __AutoLoad, callers must call loadPayslip or setPayslip first.
            Throw New Exception("Attempted to access Payslip before calling loadPayslip [EMP_PAYSLIP]")
          End If
        End If
        Return _Payslip
      End Get
    End Property
    Public ReadOnly Property payslipno_NiceID As String
      Get
        If Not payslipno.HasValue Then Return Nothing
        Return payslipno.Value.ToString
      End Get
    End Property
    ''' <summary>
    ''' False only says no object is held; the key may still be set.
    ''' </summary>
    Public Function isloadedPayslip() As Boolean
      If _Payslip Is Nothing Then Return False
      Return True
    End Function
    Public Sub unloadPayslip()
      _Payslip = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fetch even when the held object matches; cached switches from ddx.Load to
    ''' ddx.LoadCached.
    ''' </summary>
    Public Sub loadPayslip(Optional reload As Boolean = False, Optional cached As Boolean = False)
      Dim ddx = _ddx
      If ddx Is Nothing Then
        ' In auto-load mode a missing context is not an error; the current object is left in
        ' place.
        If __AutoLoad Then Return
        Throw New Exception("_ddx DataContext not set - loadPayslip")
      End If

      If Not _payslipno.HasValue Then
        _Payslip = Nothing
        Return
      End If
      If Not _Payslip Is Nothing Then 'Auto Reload if load data doesn't match
        ' Skips the fetch when the held payslip's key equals _payslipno. Example: held key 5,
        ' _payslipno 5, no reload returns early; if _FromDictionary set _payslipno to 7 (it does
        ' not clear _Payslip), keys differ and the row is fetched again.
        If Not reload AndAlso Not _Payslip Is Nothing AndAlso (Not (_Payslip.__primarykey <> _payslipno)) Then Return
      End If

      If cached Then
        _Payslip = ddx.LoadCached(Of Global.melredor.Employee.Emp_Payslip)(_payslipno)
      Else
        _Payslip = ddx.Load(Of Global.melredor.Employee.Emp_Payslip)(_payslipno)
      End If
    End Sub
    ''' <summary>
    ''' Sets object and key together without PropertyModify or the database existence check; the
    ''' object is trusted to be the right type of row.
    ''' </summary>
    Public Sub setPayslip(ob As Global.melredor.Employee.Emp_Payslip)
      Dim Mod_NeedsUpdate As Boolean = False

      ' Payslip is read only when already loaded, so this comparison never triggers auto-loading
      ' or the not-loaded exception.
      If Me.isloadedPayslip Then
        If Not Me.Payslip Is ob Then Mod_NeedsUpdate = True
      Else
        Mod_NeedsUpdate = True
      End If

      _Payslip = ob
      ' Passing Nothing clears the key; the event is always raised here because the held object,
      ' if any, differs from Nothing.
      If ob Is Nothing Then
        _payslipno = Nothing
      Else
        ' An equal key means no event even for a different instance. Example: _payslipno 5 and ob
        ' key 5 raises nothing; ob key 9 stores 9 and raises payslipno.
        If _payslipno.HasValue AndAlso (_payslipno = ob.__primarykey) Then
          Mod_NeedsUpdate = False
        Else
          ' The object's key is converted to Integer, so a non-numeric key throws here after
          ' _Payslip has already been replaced.
          _payslipno = Convert.ToInt32(ob.__primarykey)
          Mod_NeedsUpdate = True
        End If
      End If

      If Mod_NeedsUpdate Then PropertyHasChanged("payslipno")
    End Sub

		''' <summary>
		''' Tax/income code key; behaves like payslipno, checked against Emp_Taxincomecodes.
		''' </summary>
		Dim _taxcodeno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property taxcodeno As System.Nullable(Of Integer)
      Get
        Return _taxcodeno
      End Get
      Set(value As System.Nullable(Of Integer))
        ' Zero is stored as Nothing, as for payslipno.
        If value.HasValue AndAlso value = 0 Then value = Nothing

        Dim Mod_NeedsUpdate As Boolean = False

        'Modify
        Dim newValue = Me.PropertyModify("taxcodeno", value)
        value = newValue

        If (Not value.HasValue) AndAlso Not _taxcodeno.HasValue Then
          'No change
        ElseIf (Not value.HasValue) OrElse (Not _taxcodeno.HasValue) OrElse (Not value.Equals(_taxcodeno)) Then
          Mod_NeedsUpdate = True
        End If

        If Mod_NeedsUpdate Then
          'Check foreign key
          If Not _ddx Is Nothing Then
						If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Emp_Taxincomecodes)(value) Then
              Throw New DatabaseNotFoundException(String.Format("EMP_TAXINCOMECODES #{0} Does Not Exist In Database [Emp_Payslip_Deductions]", value))
            End If
          End If
          ' Cleared so Taxcode reloads for the new key.
          _Taxcode = Nothing
          _taxcodeno = value
          PropertyHasChanged("taxcodeno")
        End If
      End Set
    End Property
    Dim _Taxcode As Global.melredor.Employee.Emp_Taxincomecodes = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()>
		<Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Taxcode As Global.melredor.Employee.Emp_Taxincomecodes
      Get
        If Not _taxcodeno.HasValue Then
          Return Nothing
        End If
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
    Public ReadOnly Property taxcodeno_NiceID As String
      Get
        If Not taxcodeno.HasValue Then Return Nothing
        Return taxcodeno.Value.ToString
      End Get
    End Property
    Public Function isloadedTaxcode() As Boolean
      If _Taxcode Is Nothing Then Return False
      Return True
    End Function
    Public Sub unloadTaxcode()
      _Taxcode = Nothing
    End Sub
    Public Sub loadTaxcode(Optional reload As Boolean = False, Optional cached As Boolean = False)
      Dim ddx = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then Return
        Throw New Exception("_ddx DataContext not set - loadTaxcode")
      End If

      If Not _taxcodeno.HasValue Then
        _Taxcode = Nothing
        Return
      End If
      If Not _Taxcode Is Nothing Then 'Auto Reload if load data doesn't match
        ' Returns early only when the held code's key matches _taxcodeno and no reload is asked
        ' for.
        If Not reload AndAlso Not _Taxcode Is Nothing AndAlso (Not (_Taxcode.__primarykey <> _taxcodeno)) Then Return
      End If

      If cached Then
        _Taxcode = ddx.LoadCached(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
      Else
        _Taxcode = ddx.Load(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
      End If
    End Sub
    Public Sub setTaxcode(ob As Global.melredor.Employee.Emp_Taxincomecodes)
      Dim Mod_NeedsUpdate As Boolean = False

      If Me.isloadedTaxcode Then
        If Not Me.Taxcode Is ob Then Mod_NeedsUpdate = True
      Else
        Mod_NeedsUpdate = True
      End If

      _Taxcode = ob
      If ob Is Nothing Then
        _taxcodeno = Nothing
      Else
        ' Same key keeps the event off; a new key is copied from the object and raises taxcodeno.
        If _taxcodeno.HasValue AndAlso (_taxcodeno = ob.__primarykey) Then
          Mod_NeedsUpdate = False
        Else
          _taxcodeno = Convert.ToInt32(ob.__primarykey)
          Mod_NeedsUpdate = True
        End If
      End If

      If Mod_NeedsUpdate Then PropertyHasChanged("taxcodeno")
    End Sub

		''' <summary>
		''' GL account key; behaves like payslipno, checked against GL.Glaccount.
		''' </summary>
		Dim _glaccno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property glaccno As System.Nullable(Of Integer)
      Get
        Return _glaccno
      End Get
      Set(value As System.Nullable(Of Integer))
        If value.HasValue AndAlso value = 0 Then value = Nothing

        Dim Mod_NeedsUpdate As Boolean = False

        'Modify
        Dim newValue = Me.PropertyModify("glaccno", value)
        value = newValue

        If (Not value.HasValue) AndAlso Not _glaccno.HasValue Then
          'No change
        ElseIf (Not value.HasValue) OrElse (Not _glaccno.HasValue) OrElse (Not value.Equals(_glaccno)) Then
          Mod_NeedsUpdate = True
        End If

        If Mod_NeedsUpdate Then
          'Check foreign key
          If Not _ddx Is Nothing Then
						If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
              Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payslip_Deductions]", value))
            End If
          End If
          ' Cleared so Glacc reloads for the new key.
          _Glacc = Nothing
          _glaccno = value
          PropertyHasChanged("glaccno")
        End If
      End Set
    End Property
    Dim _Glacc As Global.melredor.GL.Glaccount = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()>
		<Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Glacc As Global.melredor.GL.Glaccount
      Get
        If Not _glaccno.HasValue Then
          Return Nothing
        End If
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
    Public ReadOnly Property glaccno_NiceID As String
      Get
        If Not glaccno.HasValue Then Return Nothing
        Return glaccno.Value.ToString
      End Get
    End Property
    Public Function isloadedGlacc() As Boolean
      If _Glacc Is Nothing Then Return False
      Return True
    End Function
    Public Sub unloadGlacc()
      _Glacc = Nothing
    End Sub
    Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
      Dim ddx = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then Return
        Throw New Exception("_ddx DataContext not set - loadGlacc")
      End If

      If Not _glaccno.HasValue Then
        _Glacc = Nothing
        Return
      End If
      If Not _Glacc Is Nothing Then 'Auto Reload if load data doesn't match
        ' The key is read through the DD.GL.Glaccount type; a mismatch with _glaccno forces a new
        ' fetch.
        If Not reload AndAlso Not _Glacc Is Nothing AndAlso (Not (DirectCast(_Glacc, Global.melredor.DD.GL.Glaccount).__primarykey <> _glaccno)) Then Return
      End If

      If cached Then
        _Glacc = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_glaccno)
      Else
        _Glacc = ddx.Load(Of Global.melredor.GL.Glaccount)(_glaccno)
      End If
    End Sub
    Public Sub setGlacc(ob As Global.melredor.GL.Glaccount)
      Dim Mod_NeedsUpdate As Boolean = False

      If Me.isloadedGlacc Then
        If Not Me.Glacc Is ob Then Mod_NeedsUpdate = True
      Else
        Mod_NeedsUpdate = True
      End If

      _Glacc = ob
      If ob Is Nothing Then
        _glaccno = Nothing
      Else
        ' As in setPayslip, an unchanged key raises no event; otherwise the key is taken from the
        ' object's __primarykey.
        If _glaccno.HasValue AndAlso (_glaccno = DirectCast(ob, Global.melredor.DD.GL.Glaccount).__primarykey) Then
          Mod_NeedsUpdate = False
        Else
          _glaccno = Convert.ToInt32(DirectCast(ob, Global.melredor.DD.GL.Glaccount).__primarykey)
          Mod_NeedsUpdate = True
        End If
      End If

      If Mod_NeedsUpdate Then PropertyHasChanged("glaccno")
    End Sub

		Dim _description As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description As String
      Get
        Return _description
      End Get
      Set(value As String)
        Dim Mod_NeedsUpdate As Boolean = False
        ' Text longer than 255 characters keeps its first 255; truncation alone marks a change, so
        ' the event fires even if the cut value equals the stored one.
        If Not value Is Nothing AndAlso value.Length > 255 Then
          value = value.Substring(0, 255)
          Mod_NeedsUpdate = True
        End If

        'Modify
        Dim newValue = Me.PropertyModify("description", value)
        value = newValue

        ' Null-aware comparison; String.Equals is ordinal and case-sensitive, so a case-only
        ' difference counts as a change.
        If value Is Nothing Then
          If _description Is Nothing Then
          Else
            Mod_NeedsUpdate = True
          End If
        ElseIf Not value.Equals(_description) Then
          Mod_NeedsUpdate = True
        End If

        If Mod_NeedsUpdate Then
          _description = value
          PropertyHasChanged("description")
        End If
      End Set
    End Property

		Dim _amount As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property amount As Decimal
      Get
        Return _amount
      End Get
      Set(value As Decimal)
        Dim Mod_NeedsUpdate As Boolean = False
        ' Values outside the 12,2 range are clamped to its bounds, but not while _ddx is loading,
        ' so loaded data passes through unchanged.
        If value > Main.MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse _ddx._loading = False) Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
        If value < Main.MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse _ddx._loading = False) Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If

        'Modify
        Dim newValue = Me.PropertyModify("amount", value)
        value = newValue

        ' The clamped, modified value is compared with the stored decimal; equal values raise
        ' nothing.
        If _amount <> value Then Mod_NeedsUpdate = True

        If Mod_NeedsUpdate Then
          _amount = value
          PropertyHasChanged("amount")
        End If
      End Set
    End Property

		Dim _tag As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property tag As String
      Get
        Return _tag
      End Get
      Set(value As String)
        Dim Mod_NeedsUpdate As Boolean = False
        ' Same 255-character cut and change rules as description.
        If Not value Is Nothing AndAlso value.Length > 255 Then
          value = value.Substring(0, 255)
          Mod_NeedsUpdate = True
        End If

        'Modify
        Dim newValue = Me.PropertyModify("tag", value)
        value = newValue

        If value Is Nothing Then
          If _tag Is Nothing Then
          Else
            Mod_NeedsUpdate = True
          End If
        ElseIf Not value.Equals(_tag) Then
          Mod_NeedsUpdate = True
        End If

        If Mod_NeedsUpdate Then
          _tag = value
          PropertyHasChanged("tag")
        End If
      End Set
    End Property

		Dim _nota As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property nota As String
      Get
        Return _nota
      End Get
      Set(value As String)
        Dim Mod_NeedsUpdate As Boolean = False
        ' Same 255-character cut and change rules as description.
        If Not value Is Nothing AndAlso value.Length > 255 Then
          value = value.Substring(0, 255)
          Mod_NeedsUpdate = True
        End If

        'Modify
        Dim newValue = Me.PropertyModify("nota", value)
        value = newValue

        If value Is Nothing Then
          If _nota Is Nothing Then
          Else
            Mod_NeedsUpdate = True
          End If
        ElseIf Not value.Equals(_nota) Then
          Mod_NeedsUpdate = True
        End If

        If Mod_NeedsUpdate Then
          _nota = value
          PropertyHasChanged("nota")
        End If
      End Set
    End Property

#End Region

    ''' <summary>
    ''' Name-to-type map passed to DDbase.SanitizeDictionary; the navigation names Payslip, Taxcode
    ''' and Glacc are listed with the nullable integer type of their keys.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim d = New Dictionary(Of String, Type)(8)
      d.Add("pkno", GetType(Integer))
      d.Add("payslipno", GetType(System.Nullable(Of Integer)))
      d.Add("Payslip", GetType(System.Nullable(Of Integer)))
      d.Add("taxcodeno", GetType(System.Nullable(Of Integer)))
      d.Add("Taxcode", GetType(System.Nullable(Of Integer)))
      d.Add("glaccno", GetType(System.Nullable(Of Integer)))
      d.Add("Glacc", GetType(System.Nullable(Of Integer)))
      d.Add("description", GetType(String))
      d.Add("amount", GetType(Decimal))
      d.Add("tag", GetType(String))
      d.Add("nota", GetType(String))
      Return d
    End Function
    ''' <summary>
    ''' Filters and converts an incoming dictionary using the field map above.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

#Region " Serialization Override "
    ''' <summary>
    ''' Writes backing fields directly: keys absent from dict leave fields untouched, DBNull gives
    ''' Nothing, and no PropertyModify, truncation, clamping, foreign-key check or change event
    ''' happens. Cached related objects stay; the load methods catch key mismatches.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim ob As Object = Nothing
      If dict.TryGetValue("pkno", ob) Then
        If ob Is DBNull.Value Then
          ' For the Integer key, Nothing stores 0.
          _pkno = Nothing
        Else
          _pkno = CInt(ob)
        End If
      End If
      If dict.TryGetValue("payslipno", ob) Then
        If ob Is DBNull.Value Then
          _payslipno = Nothing
        Else
          ' The boxed value is converted implicitly to Nullable(Of Integer), so a value of another
          ' numeric type is converted rather than rejected.
          _payslipno = ob
        End If
      End If
      If dict.TryGetValue("taxcodeno", ob) Then
        If ob Is DBNull.Value Then
          _taxcodeno = Nothing
        Else
          _taxcodeno = ob
        End If
      End If
      If dict.TryGetValue("glaccno", ob) Then
        If ob Is DBNull.Value Then
          _glaccno = Nothing
        Else
          _glaccno = ob
        End If
      End If
      If dict.TryGetValue("description", ob) Then
        If ob Is DBNull.Value Then
          _description = Nothing
        Else
          _description = CStr(ob)
        End If
      End If
      If dict.TryGetValue("amount", ob) Then
        If ob Is DBNull.Value Then
          ' Nothing on a Decimal stores 0.
          _amount = Nothing
        Else
          _amount = CDec(ob)
        End If
      End If
      If dict.TryGetValue("tag", ob) Then
        If ob Is DBNull.Value Then
          _tag = Nothing
        Else
          _tag = CStr(ob)
        End If
      End If
      If dict.TryGetValue("nota", ob) Then
        If ob Is DBNull.Value Then
          _nota = Nothing
        Else
          _nota = CStr(ob)
        End If
      End If
    End Sub
    ''' <summary>
    ''' Emits the eight column values only; related objects are not included, and an empty nullable
    ''' key is stored as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict = New Dictionary(Of String, Object)(8)
      dict.Add("pkno", _pkno)
      dict.Add("payslipno", _payslipno)
      dict.Add("taxcodeno", _taxcodeno)
      dict.Add("glaccno", _glaccno)
      dict.Add("description", _description)
      dict.Add("amount", _amount)
      dict.Add("tag", _tag)
      dict.Add("nota", _nota)
      Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader positions; columns missing from the result set leave
    ''' their fields unchanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("pkno", i) Then
        If reader.IsDBNull(i) Then
					' A null key column becomes 0.
					_pkno = Nothing
				Else
					_pkno = reader.GetInt32(i)
				End If
			End If
      If colidx.TryGetValue("payslipno", i) Then
        If reader.IsDBNull(i) Then
          _payslipno = Nothing
        Else
					_payslipno = reader.GetInt32(i)
				End If
			End If
      If colidx.TryGetValue("taxcodeno", i) Then
        If reader.IsDBNull(i) Then
          _taxcodeno = Nothing
        Else
					_taxcodeno = reader.GetInt32(i)
				End If
			End If
      If colidx.TryGetValue("glaccno", i) Then
        If reader.IsDBNull(i) Then
          _glaccno = Nothing
        Else
					_glaccno = reader.GetInt32(i)
				End If
			End If
      If colidx.TryGetValue("description", i) Then
        If reader.IsDBNull(i) Then
          _description = Nothing
        Else
					_description = reader.GetString(i)
				End If
			End If
      If colidx.TryGetValue("amount", i) Then
        If reader.IsDBNull(i) Then
					_amount = Nothing
				Else
					' Only the upper bound is applied on read: a value above the 12,2 maximum is
					' capped, a value below the minimum is kept as read.
					_amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
				End If
			End If
      If colidx.TryGetValue("tag", i) Then
        If reader.IsDBNull(i) Then
          _tag = Nothing
        Else
					' Strings are read as stored, without the 255-character cut the setters apply.
					_tag = reader.GetString(i)
				End If
			End If
      If colidx.TryGetValue("nota", i) Then
        If reader.IsDBNull(i) Then
          _nota = Nothing
        Else
					_nota = reader.GetString(i)
				End If
			End If
		End Sub
#End Region

End Class
End Namespace
