' Represents one row of the GL_ADJUSTMENTJOURNAL_DETAIL table: a detail line keyed by
' ajbatchdetailno, with credit and debit amounts, a VAT amount, text fields, a date and a sequence
' number. It also holds five optional foreign keys, pointing to Gl_Adjustmentjournal,
' C_Audit_Trail, Glaccount, C_Vattable and C_Branches. Every property setter normalises the
' incoming value, routes it through PropertyModify, compares it with the stored field, and calls
' PropertyHasChanged only on a real change. Each foreign key pairs a nullable number with a cached
' related object, which the navigation getter, loadX, unloadX and setX keep in step. Rows enter
' through _FromSQLReader or _FromDictionary, which write the backing fields directly and skip
' every setter rule.
Namespace DD.GL
<Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Gl_Adjustmentjournal_Detail
	Inherits DDbase

	''' <summary>
	''' Table name handed to DDbase, which uses it to address this entity's rows.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __table As String
		Get
			Return "GL_ADJUSTMENTJOURNAL_DETAIL"
		End Get
	End Property

	''' <summary>
	''' The generic key slot is just the ajbatchdetailno property, so reading or assigning
	''' __primarykey goes through that typed property and its change notification.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> Public Overrides Property __primarykey As Object
		Get
			Return Me.ajbatchdetailno
		End Get
		Set
			Me.ajbatchdetailno = value
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "ajbatchdetailno"
		End Get
	End Property

	Private _ajbatchdetailno As Int32
	Private _ajbatchno As Int32?
	''' <summary>
	''' Cache of the Gl_Adjustmentjournal matching _ajbatchno. It is reset to Nothing whenever the
	''' ajbatchno setter accepts a new key, so a stale object is never returned for a changed key.
	''' </summary>
	Private _Ajbatch As melredor.GL.Gl_Adjustmentjournal = Nothing
	Private _auditno As Int32?
	Private _Audit As melredor.Common.C_Audit_Trail = Nothing
	Private _credit As Decimal
	Private _debit As Decimal
	Private _description As String
	Private _glaccno As Int32?
	Private _Glacc As melredor.GL.Glaccount = Nothing
	Private _gldate As DateTime?
	Private _note As String
	Private _reference As String
	Private _seq As Int32
	Private _vatamount As Decimal
	Private _vattypeno As Int32?
	Private _Vattype As melredor.Common.C_Vattable = Nothing
	Private _branchno As Int32?
	Private _Branch As melredor.Common.C_Branches = Nothing

	''' <summary>
	''' Text form of the key. For a nullable key, the matching _NiceID property returns Nothing
	''' rather than an empty string when no value is present.
	''' </summary>
	Public ReadOnly Property ajbatchdetailno_NiceID As String
		Get
			Return ajbatchdetailno.ToString
		End Get
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property ajbatchdetailno As Int32
		Get
			Return _ajbatchdetailno
		End Get
		Set(ByVal value As Int32)
			' The value returned by PropertyModify is the one stored and compared, so that hook
			' may replace what the caller passed.
			Dim haschange As Boolean = False
			value = CInt(PropertyModify("ajbatchdetailno", value))
			If _ajbatchdetailno <> value Then haschange = True
			If haschange Then
				_ajbatchdetailno = value
				PropertyHasChanged("ajbatchdetailno")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property ajbatchno As Int32?
		Get
			Return _ajbatchno
		End Get
		Set(ByVal value As Int32?)
			' Zero is treated as "no reference", so assigning 0 stores Nothing and never triggers
			' the existence lookup.
			If value = 0 Then value = Nothing
			Dim haschange As Boolean = False
			' The key is first compared with the stored one after normalisation. An unchanged key,
			' including Nothing to Nothing, exits without the database check or notification.
			value = DirectCast(PropertyModify("ajbatchno", value), Int32?)
			If Not value.HasValue Then
				If _ajbatchno.HasValue Then haschange = True
			ElseIf Not value.Equals(_ajbatchno) Then
				haschange = True
			End If
			If haschange Then
				' The foreign row is checked only when a context is attached, a key is present,
				' the context is not loading, and __checkForeignExists is set. A missing row
				' raises DatabaseNotFoundException before any field is touched, so the old key and
				' cache survive the failed assignment.
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
					If Not _ddx.Exists(Of melredor.GL.Gl_Adjustmentjournal)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("GL_ADJUSTMENTJOURNAL #{0} Does Not Exist In Database [Gl_Adjustmentjournal_Detail]", value))
				End If
				' The cached object is dropped before the new key is stored. The next Ajbatch read
				' then reloads, or throws when auto-loading is off.
				_Ajbatch = Nothing
				_ajbatchno = value
				PropertyHasChanged("ajbatchno")
			End If
		End Set
	End Property

	''' <summary>
	''' With no key this returns Nothing. With a key but no cached object, it loads only when
	''' __AutoLoad is set and throws otherwise. Because loadAjbatch exits quietly when no context is
	''' attached, this getter can still return Nothing while a key is present.
	''' </summary>
	<System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore> <System.Runtime.Serialization.IgnoreDataMember> Public Overridable ReadOnly Property Ajbatch As melredor.GL.Gl_Adjustmentjournal
		Get
			If Not _ajbatchno.HasValue Then Return Nothing
			If _Ajbatch Is Nothing Then
				If __AutoLoad Then
					Me.loadAjbatch()
				Else
					Throw New Exception("Attempted to access Ajbatch before calling loadAjbatch [GL_ADJUSTMENTJOURNAL]")
				End If
			End If
			Return _Ajbatch
		End Get
	End Property

	Public ReadOnly Property ajbatchno_NiceID As String
		Get
			If Not ajbatchno.HasValue Then Return Nothing
			Return ajbatchno.ToString
		End Get
	End Property

	Public Function isloadedAjbatch() As Boolean
		If _Ajbatch Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadAjbatch()
		_Ajbatch = Nothing
	End Sub

	''' <summary>
	''' Fills _Ajbatch from _ddx, either uncached or via LoadCached when cached is True. Without a
	''' context it does nothing under auto-load and throws otherwise. A cleared key also clears the
	''' cache.
	''' </summary>
	Public Sub loadAjbatch(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As MelreDorContext = Me._ddx
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadAjbatch")
			End If
		End If
		If Not _ajbatchno.HasValue Then _Ajbatch = Nothing : Exit Sub
		' If an object is already cached and reload is False, it is kept only when its
		' __primarykey matches _ajbatchno. A mismatch, such as cache key 5 against field key 7,
		' jumps to the reload label and fetches row 7.
		If Not _Ajbatch Is Nothing AndAlso Not reload Then
			If _Ajbatch Is Nothing OrElse _Ajbatch.__primarykey <> _ajbatchno Then
				GoTo reload
			Else
				Exit Sub
			End If
		End If
reload:
		If cached Then
			_Ajbatch = _ddx.LoadCached(Of melredor.GL.Gl_Adjustmentjournal)(_ajbatchno)
		Else
			_Ajbatch = _ddx.Load(Of melredor.GL.Gl_Adjustmentjournal)(_ajbatchno)
		End If
	End Sub

	''' <summary>
	''' Sets the related object and its key together. This bypasses PropertyModify and the existence
	''' check, and it notifies under the key name ajbatchno, since no property exists for the object
	''' itself.
	''' </summary>
	Public Sub setAjbatch(ob As melredor.GL.Gl_Adjustmentjournal)
		Dim haschange As Boolean
		If isloadedAjbatch() Then
			If Not Ajbatch Is ob Then
				haschange = True
			Else
				haschange = False
			End If
		Else
			haschange = True
		End If
		' The cache is always replaced with ob, even when the key ends up unchanged.
		_Ajbatch = ob
		' Passing Nothing clears the key. A notification follows only if nothing was cached, or
		' the cached object was a different instance.
		If ob Is Nothing Then
			_ajbatchno = Nothing
		Else
			' For a non-null ob, the key comparison alone decides the notification. With
			' _ajbatchno = 5 and ob key 5, nothing is raised. With ob key 7, _ajbatchno becomes 7
			' and "ajbatchno" is raised.
			If _ajbatchno.HasValue AndAlso _ajbatchno = ob.__primarykey Then
				haschange = False
			Else
				_ajbatchno = Convert.ToInt32(ob.__primarykey)
				haschange = True
			End If
		End If
		If haschange Then
			PropertyHasChanged("ajbatchno")
		End If
	End Sub

	<System.Runtime.Serialization.DataMember> Public Overridable Property auditno As Int32?
		Get
			Return _auditno
		End Get
		Set(ByVal value As Int32?)
			' Same rules as ajbatchno: 0 becomes Nothing, then a C_Audit_Trail existence check,
			' then the Audit cache is cleared before the new key is stored.
			If value = 0 Then value = Nothing
			Dim haschange As Boolean = False
			value = DirectCast(PropertyModify("auditno", value), Int32?)
			If Not value.HasValue Then
				If _auditno.HasValue Then haschange = True
			ElseIf Not value.Equals(_auditno) Then
				haschange = True
			End If
			If haschange Then
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
					If Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Gl_Adjustmentjournal_Detail]", value))
				End If
				_Audit = Nothing
				_auditno = value
				PropertyHasChanged("auditno")
			End If
		End Set
	End Property

	''' <summary>
	''' Lazily resolves auditno, following the same auto-load and throw rules as Ajbatch.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> <Newtonsoft.Json.JsonIgnore> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
		Get
			If Not _auditno.HasValue Then Return Nothing
			If _Audit Is Nothing Then
				If __AutoLoad Then
					Me.loadAudit()
				Else
					Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
				End If
			End If
			Return _Audit
		End Get
	End Property

	Public ReadOnly Property auditno_NiceID As String
		Get
			If Not auditno.HasValue Then Return Nothing
			Return auditno.ToString
		End Get
	End Property

	Public Function isloadedAudit() As Boolean
		If _Audit Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadAudit()
		_Audit = Nothing
	End Sub

	''' <summary>
	''' Same load, cache-match and reload flow as loadAjbatch, applied to _auditno and
	''' C_Audit_Trail.
	''' </summary>
	Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As MelreDorContext = Me._ddx
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadAudit")
			End If
		End If
		If Not _auditno.HasValue Then _Audit = Nothing : Exit Sub
		If Not _Audit Is Nothing AndAlso Not reload Then
			If _Audit Is Nothing OrElse _Audit.__primarykey <> _auditno Then
				GoTo reload
			Else
				Exit Sub
			End If
		End If
reload:
		If cached Then
			_Audit = _ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
		Else
			_Audit = _ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
		End If
	End Sub

	''' <summary>
	''' Same key and object synchronisation as setAjbatch; a notification is raised under "auditno".
	''' </summary>
	Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
		Dim haschange As Boolean
		If isloadedAudit() Then
			If Not Audit Is ob Then
				haschange = True
			Else
				haschange = False
			End If
		Else
			haschange = True
		End If
		_Audit = ob
		If ob Is Nothing Then
			_auditno = Nothing
		Else
			If _auditno.HasValue AndAlso _auditno = ob.__primarykey Then
				haschange = False
			Else
				_auditno = Convert.ToInt32(ob.__primarykey)
				haschange = True
			End If
		End If
		If haschange Then
			PropertyHasChanged("auditno")
		End If
	End Sub

	<System.Runtime.Serialization.DataMember> Public Overridable Property credit As Decimal
		Get
			Return _credit
		End Get
		Set(ByVal value As Decimal)
			Dim haschange As Boolean = False
			' Out-of-range amounts are clamped to the bounds returned by Main for (14, 2), but
			' only when no context is attached or it is not loading. During a load, the value
			' passes through unclamped.
			If value > Main.MaxValuePrecisionScale(14, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(14, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(14, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(14, 2)
				End If
			End If
			' The clamp runs before PropertyModify, so that hook sees the bounded value and may
			' still change it.
			value = CDec(PropertyModify("credit", value))
			If _credit <> value Then haschange = True
			If haschange Then
				_credit = value
				PropertyHasChanged("credit")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property debit As Decimal
		Get
			Return _debit
		End Get
		Set(ByVal value As Decimal)
			Dim haschange As Boolean = False
			' Debit follows the same (14, 2) clamping and loading exemption as credit.
			If value > Main.MaxValuePrecisionScale(14, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(14, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(14, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(14, 2)
				End If
			End If
			value = CDec(PropertyModify("debit", value))
			If _debit <> value Then haschange = True
			If haschange Then
				_debit = value
				PropertyHasChanged("debit")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			Dim haschange As Boolean = False
			If value IsNot Nothing Then
				' Strings longer than 60 characters keep their first 60 characters. haschange is
				' forced to True here, so a 61-character input whose first 60 characters equal the
				' stored value still raises PropertyHasChanged.
				If value.Length > 60 Then
					value = value.Substring(0, 60)
					haschange = True
				End If
			End If
			' PropertyModify runs after truncation, and its result may be Nothing, which the next
			' branch handles without calling Equals on it.
			value = CStr(PropertyModify("description", value))
			If value Is Nothing Then
				If _description IsNot Nothing Then haschange = True
			Else
				' The comparison uses ordinal, case-sensitive String.Equals, so "abc" replacing
				' "ABC" counts as a change.
				If Not value.Equals(_description) Then haschange = True
			End If
			If haschange Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property glaccno As Int32?
		Get
			Return _glaccno
		End Get
		Set(ByVal value As Int32?)
			' Same zero-to-Nothing, Glaccount existence check and cache reset pattern as the other
			' foreign keys.
			If value = 0 Then value = Nothing
			Dim haschange As Boolean = False
			value = DirectCast(PropertyModify("glaccno", value), Int32?)
			If Not value.HasValue Then
				If _glaccno.HasValue Then haschange = True
			ElseIf Not value.Equals(_glaccno) Then
				haschange = True
			End If
			If haschange Then
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
					If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Adjustmentjournal_Detail]", value))
				End If
				_Glacc = Nothing
				_glaccno = value
				PropertyHasChanged("glaccno")
			End If
		End Set
	End Property

	''' <summary>
	''' Lazily resolves glaccno, following the same auto-load and throw rules as Ajbatch.
	''' </summary>
	<Newtonsoft.Json.JsonIgnore> <System.Runtime.Serialization.IgnoreDataMember> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Glacc As melredor.GL.Glaccount
		Get
			If Not _glaccno.HasValue Then Return Nothing
			If _Glacc Is Nothing Then
				If __AutoLoad Then
					Me.loadGlacc()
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
			Return glaccno.ToString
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
	''' Same load flow as loadAjbatch, applied to _glaccno and Glaccount.
	''' </summary>
	Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As MelreDorContext = Me._ddx
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadGlacc")
			End If
		End If
		If Not _glaccno.HasValue Then _Glacc = Nothing : Exit Sub
		If Not _Glacc Is Nothing AndAlso Not reload Then
			If _Glacc Is Nothing OrElse _Glacc.__primarykey <> _glaccno Then
				GoTo reload
			Else
				Exit Sub
			End If
		End If
reload:
		If cached Then
			_Glacc = _ddx.LoadCached(Of melredor.GL.Glaccount)(_glaccno)
		Else
			_Glacc = _ddx.Load(Of melredor.GL.Glaccount)(_glaccno)
		End If
	End Sub

	''' <summary>
	''' Same synchronisation as setAjbatch; a notification is raised under "glaccno".
	''' </summary>
	Public Sub setGlacc(ob As melredor.GL.Glaccount)
		Dim haschange As Boolean
		If isloadedGlacc() Then
			If Not Glacc Is ob Then
				haschange = True
			Else
				haschange = False
			End If
		Else
			haschange = True
		End If
		_Glacc = ob
		If ob Is Nothing Then
			_glaccno = Nothing
		Else
			If _glaccno.HasValue AndAlso _glaccno = ob.__primarykey Then
				haschange = False
			Else
				_glaccno = Convert.ToInt32(ob.__primarykey)
				haschange = True
			End If
		End If
		If haschange Then
			PropertyHasChanged("glaccno")
		End If
	End Sub

	<System.Runtime.Serialization.DataMember> Public Overridable Property gldate As DateTime?
		Get
			Return _gldate
		End Get
		Set(ByVal value As DateTime?)
			' The date is not range-checked or truncated. Only PropertyModify can alter it, and
			' Nullable equality decides whether a change occurred.
			Dim haschange As Boolean = False
			value = DirectCast(PropertyModify("gldate", value), DateTime?)
			If Not value.HasValue Then
				If _gldate.HasValue Then haschange = True
			ElseIf Not value.Equals(_gldate) Then
				haschange = True
			End If
			If haschange Then
				_gldate = value
				PropertyHasChanged("gldate")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property note As String
		Get
			Return _note
		End Get
		Set(ByVal value As String)
			Dim haschange As Boolean = False
			If value IsNot Nothing Then
				' The note field keeps its first 60 characters and, like description, forces a
				' change flag whenever truncation happened.
				If value.Length > 60 Then
					value = value.Substring(0, 60)
					haschange = True
				End If
			End If
			value = CStr(PropertyModify("note", value))
			If value Is Nothing Then
				If _note IsNot Nothing Then haschange = True
			Else
				If Not value.Equals(_note) Then haschange = True
			End If
			If haschange Then
				_note = value
				PropertyHasChanged("note")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property reference As String
		Get
			Return _reference
		End Get
		Set(ByVal value As String)
			Dim haschange As Boolean = False
			If value IsNot Nothing Then
				' The reference field is limited to 40 characters, with the same forced change on
				' truncation.
				If value.Length > 40 Then
					value = value.Substring(0, 40)
					haschange = True
				End If
			End If
			value = CStr(PropertyModify("reference", value))
			If value Is Nothing Then
				If _reference IsNot Nothing Then haschange = True
			Else
				If Not value.Equals(_reference) Then haschange = True
			End If
			If haschange Then
				_reference = value
				PropertyHasChanged("reference")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property seq As Int32
		Get
			Return _seq
		End Get
		Set(ByVal value As Int32)
			Dim haschange As Boolean = False
			' No bounds apply; seq changes only through PropertyModify and a plain inequality
			' test.
			value = CInt(PropertyModify("seq", value))
			If _seq <> value Then haschange = True
			If haschange Then
				_seq = value
				PropertyHasChanged("seq")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property vatamount As Decimal
		Get
			Return _vatamount
		End Get
		Set(ByVal value As Decimal)
			Dim haschange As Boolean = False
			' The VAT amount uses the narrower (11, 2) bounds from Main, with the same loading
			' exemption as credit and debit.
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
			value = CDec(PropertyModify("vatamount", value))
			If _vatamount <> value Then haschange = True
			If haschange Then
				_vatamount = value
				PropertyHasChanged("vatamount")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember> Public Overridable Property vattypeno As Int32?
		Get
			Return _vattypeno
		End Get
		Set(ByVal value As Int32?)
			' Same zero-to-Nothing, C_Vattable existence check and cache reset pattern as the
			' other foreign keys.
			If value = 0 Then value = Nothing
			Dim haschange As Boolean = False
			value = DirectCast(PropertyModify("vattypeno", value), Int32?)
			If Not value.HasValue Then
				If _vattypeno.HasValue Then haschange = True
			ElseIf Not value.Equals(_vattypeno) Then
				haschange = True
			End If
			If haschange Then
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
					If Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Gl_Adjustmentjournal_Detail]", value))
				End If
				_Vattype = Nothing
				_vattypeno = value
				PropertyHasChanged("vattypeno")
			End If
		End Set
	End Property

	''' <summary>
	''' Lazily resolves vattypeno, following the same auto-load and throw rules as Ajbatch.
	''' </summary>
	<System.ComponentModel.Browsable(True)> <System.Runtime.Serialization.IgnoreDataMember> <Newtonsoft.Json.JsonIgnore> Public Overridable ReadOnly Property Vattype As melredor.Common.C_Vattable
		Get
			If Not _vattypeno.HasValue Then Return Nothing
			If _Vattype Is Nothing Then
				If __AutoLoad Then
					Me.loadVattype()
				Else
					Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
				End If
			End If
			Return _Vattype
		End Get
	End Property

	Public ReadOnly Property vattypeno_NiceID As String
		Get
			If Not vattypeno.HasValue Then Return Nothing
			Return vattypeno.ToString
		End Get
	End Property

	Public Function isloadedVattype() As Boolean
		If _Vattype Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadVattype()
		_Vattype = Nothing
	End Sub

	''' <summary>
	''' Same load flow as loadAjbatch, applied to _vattypeno and C_Vattable.
	''' </summary>
	Public Sub loadVattype(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As MelreDorContext = Me._ddx
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadVattype")
			End If
		End If
		If Not _vattypeno.HasValue Then _Vattype = Nothing : Exit Sub
		If Not _Vattype Is Nothing AndAlso Not reload Then
			If _Vattype Is Nothing OrElse _Vattype.__primarykey <> _vattypeno Then
				GoTo reload
			Else
				Exit Sub
			End If
		End If
reload:
		If cached Then
			_Vattype = _ddx.LoadCached(Of melredor.Common.C_Vattable)(_vattypeno)
		Else
			_Vattype = _ddx.Load(Of melredor.Common.C_Vattable)(_vattypeno)
		End If
	End Sub

	''' <summary>
	''' Same synchronisation as setAjbatch; a notification is raised under "vattypeno".
	''' </summary>
	Public Sub setVattype(ob As melredor.Common.C_Vattable)
		Dim haschange As Boolean
		If isloadedVattype() Then
			If Not Vattype Is ob Then
				haschange = True
			Else
				haschange = False
			End If
		Else
			haschange = True
		End If
		_Vattype = ob
		If ob Is Nothing Then
			_vattypeno = Nothing
		Else
			If _vattypeno.HasValue AndAlso _vattypeno = ob.__primarykey Then
				haschange = False
			Else
				_vattypeno = Convert.ToInt32(ob.__primarykey)
				haschange = True
			End If
		End If
		If haschange Then
			PropertyHasChanged("vattypeno")
		End If
	End Sub

	<System.Runtime.Serialization.DataMember> Public Overridable Property branchno As Int32?
		Get
			Return _branchno
		End Get
		Set(ByVal value As Int32?)
			' Same zero-to-Nothing, C_Branches existence check and cache reset pattern as the
			' other foreign keys.
			If value = 0 Then value = Nothing
			Dim haschange As Boolean = False
			value = DirectCast(PropertyModify("branchno", value), Int32?)
			If Not value.HasValue Then
				If _branchno.HasValue Then haschange = True
			ElseIf Not value.Equals(_branchno) Then
				haschange = True
			End If
			If haschange Then
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
					If Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Adjustmentjournal_Detail]", value))
				End If
				_Branch = Nothing
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	''' <summary>
	''' Lazily resolves branchno, following the same auto-load and throw rules as Ajbatch.
	''' </summary>
	<System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore> <System.Runtime.Serialization.IgnoreDataMember> Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
		Get
			If Not _branchno.HasValue Then Return Nothing
			If _Branch Is Nothing Then
				If __AutoLoad Then
					Me.loadBranch()
				Else
					Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
				End If
			End If
			Return _Branch
		End Get
	End Property

	Public ReadOnly Property branchno_NiceID As String
		Get
			If Not branchno.HasValue Then Return Nothing
			Return branchno.ToString
		End Get
	End Property

	Public Function isloadedBranch() As Boolean
		If _Branch Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadBranch()
		_Branch = Nothing
	End Sub

	''' <summary>
	''' Same load flow as loadAjbatch, applied to _branchno and C_Branches.
	''' </summary>
	Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As MelreDorContext = Me._ddx
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadBranch")
			End If
		End If
		If Not _branchno.HasValue Then _Branch = Nothing : Exit Sub
		If Not _Branch Is Nothing AndAlso Not reload Then
			If _Branch Is Nothing OrElse _Branch.__primarykey <> _branchno Then
				GoTo reload
			Else
				Exit Sub
			End If
		End If
reload:
		If cached Then
			_Branch = _ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
		Else
			_Branch = _ddx.Load(Of melredor.Common.C_Branches)(_branchno)
		End If
	End Sub

	''' <summary>
	''' Same synchronisation as setAjbatch; a notification is raised under "branchno".
	''' </summary>
	Public Sub setBranch(ob As melredor.Common.C_Branches)
		Dim haschange As Boolean
		If isloadedBranch() Then
			If Not Branch Is ob Then
				haschange = True
			Else
				haschange = False
			End If
		Else
			haschange = True
		End If
		_Branch = ob
		If ob Is Nothing Then
			_branchno = Nothing
		Else
			If _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
				haschange = False
			Else
				_branchno = Convert.ToInt32(ob.__primarykey)
				haschange = True
			End If
		End If
		If haschange Then
			PropertyHasChanged("branchno")
		End If
	End Sub

	''' <summary>
	''' Builds the name-to-type map handed to DDbase.SanitizeDictionary. Each navigation name is
	''' listed alongside its key column, typed as the nullable key rather than the entity type.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(14)
		dict("ajbatchdetailno") = GetType(Int32)
		dict("ajbatchno") = GetType(Int32?)
		dict("Ajbatch") = GetType(Int32?)
		dict("auditno") = GetType(Int32?)
		dict("Audit") = GetType(Int32?)
		dict("credit") = GetType(Decimal)
		dict("debit") = GetType(Decimal)
		dict("description") = GetType(String)
		dict("glaccno") = GetType(Int32?)
		dict("Glacc") = GetType(Int32?)
		dict("gldate") = GetType(DateTime?)
		dict("note") = GetType(String)
		dict("reference") = GetType(String)
		dict("seq") = GetType(Int32)
		dict("vatamount") = GetType(Decimal)
		' The VAT key appears here as "vattype", the same name that _FromDictionary, _ToDictionary
		' and _FromSQLReader use for _vattypeno.
		dict("vattype") = GetType(Int32?)
		dict("Vattype") = GetType(Int32?)
		dict("branchno") = GetType(Int32?)
		dict("Branch") = GetType(Int32?)
		Return dict
	End Function

	''' <summary>
	''' Shadows the base helper so callers can sanitise against this entity's own field map without
	''' supplying it.
	''' </summary>
	Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Copies present keys straight into the backing fields. No setter runs, so there is no
	''' PropertyModify call, clamping, truncation, existence check or notification, and cached
	''' related objects are left as they were. Absent keys leave their fields untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim tmp As Object = Nothing
		If dict.TryGetValue("ajbatchdetailno", tmp) Then
			' DBNull clears the field. For value-type fields such as _ajbatchdetailno, _credit or
			' _seq, assigning Nothing stores the type's default, zero.
			If tmp Is DBNull.Value Then
				_ajbatchdetailno = Nothing
			Else
				_ajbatchdetailno = CInt(tmp)
			End If
		End If
		If dict.TryGetValue("ajbatchno", tmp) Then
			If tmp Is DBNull.Value Then
				_ajbatchno = Nothing
			Else
				' DirectCast to Int32? succeeds for a boxed Integer or Nothing, but throws
				' InvalidCastException for other boxed numerics such as Long. Callers should
				' sanitise or pass Int32 values.
				_ajbatchno = DirectCast(tmp, Int32?)
			End If
		End If
		If dict.TryGetValue("auditno", tmp) Then
			If tmp Is DBNull.Value Then
				_auditno = Nothing
			Else
				_auditno = DirectCast(tmp, Int32?)
			End If
		End If
		If dict.TryGetValue("credit", tmp) Then
			If tmp Is DBNull.Value Then
				_credit = Nothing
			Else
				' CDec and CInt convert, rather than unbox, so numeric strings and other numeric
				' types are accepted for these fields.
				_credit = CDec(tmp)
			End If
		End If
		If dict.TryGetValue("debit", tmp) Then
			If tmp Is DBNull.Value Then
				_debit = Nothing
			Else
				_debit = CDec(tmp)
			End If
		End If
		If dict.TryGetValue("description", tmp) Then
			If tmp Is DBNull.Value Then
				_description = Nothing
			Else
				_description = CStr(tmp)
			End If
		End If
		If dict.TryGetValue("glaccno", tmp) Then
			If tmp Is DBNull.Value Then
				_glaccno = Nothing
			Else
				_glaccno = DirectCast(tmp, Int32?)
			End If
		End If
		If dict.TryGetValue("gldate", tmp) Then
			If tmp Is DBNull.Value Then
				_gldate = Nothing
			Else
				_gldate = DirectCast(tmp, DateTime?)
			End If
		End If
		If dict.TryGetValue("note", tmp) Then
			If tmp Is DBNull.Value Then
				_note = Nothing
			Else
				_note = CStr(tmp)
			End If
		End If
		If dict.TryGetValue("reference", tmp) Then
			If tmp Is DBNull.Value Then
				_reference = Nothing
			Else
				_reference = CStr(tmp)
			End If
		End If
		If dict.TryGetValue("seq", tmp) Then
			If tmp Is DBNull.Value Then
				_seq = Nothing
			Else
				_seq = CInt(tmp)
			End If
		End If
		If dict.TryGetValue("vatamount", tmp) Then
			If tmp Is DBNull.Value Then
				_vatamount = Nothing
			Else
				_vatamount = CDec(tmp)
			End If
		End If
		' The dictionary key read here is "vattype", not "vattypeno".
		If dict.TryGetValue("vattype", tmp) Then
			If tmp Is DBNull.Value Then
				_vattypeno = Nothing
			Else
				_vattypeno = DirectCast(tmp, Int32?)
			End If
		End If
		If dict.TryGetValue("branchno", tmp) Then
			If tmp Is DBNull.Value Then
				_branchno = Nothing
			Else
				_branchno = DirectCast(tmp, Int32?)
			End If
		End If
	End Sub

	''' <summary>
	''' Emits only the stored columns, with no navigation objects. An empty nullable boxes to
	''' Nothing rather than DBNull.Value, so consumers must treat both as null.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(14)
		dict("ajbatchdetailno") = _ajbatchdetailno
		dict("ajbatchno") = _ajbatchno
		dict("auditno") = _auditno
		dict("credit") = _credit
		dict("debit") = _debit
		dict("description") = _description
		dict("glaccno") = _glaccno
		dict("gldate") = _gldate
		dict("note") = _note
		dict("reference") = _reference
		dict("seq") = _seq
		dict("vatamount") = _vatamount
		' Written under "vattype" so that _FromDictionary can read the same dictionary back.
		dict("vattype") = _vattypeno
		dict("branchno") = _branchno
		Return dict
	End Function

	''' <summary>
	''' Fills fields from a data reader using the colidx column-name-to-ordinal map. Columns missing
	''' from the map are skipped and keep their current values. As in _FromDictionary, setters and
	''' notifications are bypassed.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("ajbatchdetailno", i) Then
			If reader.IsDBNull(i) Then
				_ajbatchdetailno = Nothing
			Else
				' GetInt32 requires the column to hold a 32-bit integer; the reader does no
				' widening or narrowing conversion here.
				_ajbatchdetailno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("ajbatchno", i) Then
			If reader.IsDBNull(i) Then
				_ajbatchno = Nothing
			Else
				_ajbatchno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("auditno", i) Then
			If reader.IsDBNull(i) Then
				_auditno = Nothing
			Else
				_auditno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("credit", i) Then
			If reader.IsDBNull(i) Then
				_credit = Nothing
			Else
				' Only the upper bound is enforced on read, via Math.Min. A value below the
				' minimum from Main is stored as read, unlike the credit setter, which clamps both
				' ends.
				_credit = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 2))
			End If
		End If
		If colidx.TryGetValue("debit", i) Then
			If reader.IsDBNull(i) Then
				_debit = Nothing
			Else
				_debit = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 2))
			End If
		End If
		If colidx.TryGetValue("description", i) Then
			If reader.IsDBNull(i) Then
				_description = Nothing
			Else
				_description = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("glaccno", i) Then
			If reader.IsDBNull(i) Then
				_glaccno = Nothing
			Else
				_glaccno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("gldate", i) Then
			If reader.IsDBNull(i) Then
				_gldate = Nothing
			Else
				_gldate = reader.GetDateTime(i)
			End If
		End If
		If colidx.TryGetValue("note", i) Then
			If reader.IsDBNull(i) Then
				_note = Nothing
			Else
				_note = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("reference", i) Then
			If reader.IsDBNull(i) Then
				_reference = Nothing
			Else
				_reference = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("seq", i) Then
			If reader.IsDBNull(i) Then
				_seq = Nothing
			Else
				_seq = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("vatamount", i) Then
			If reader.IsDBNull(i) Then
				_vatamount = Nothing
			Else
				' The VAT amount is capped at the (11, 2) maximum from Main, matching the bound
				' its setter uses.
				_vatamount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
			End If
		End If
		' The reader looks up the column by the name "vattype" and stores it in _vattypeno.
		If colidx.TryGetValue("vattype", i) Then
			If reader.IsDBNull(i) Then
				_vattypeno = Nothing
			Else
				_vattypeno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("branchno", i) Then
			If reader.IsDBNull(i) Then
				_branchno = Nothing
			Else
				' The branch key is stored without the zero-to-Nothing rule the setter applies, so
				' a database value of 0 stays 0 here.
				_branchno = reader.GetInt32(i)
			End If
		End If
	End Sub

End Class
End Namespace
