' Holds part of the Employees data class: a run of serializable properties whose setters normalize
' input, store it and announce each real change. Each Decimal setter clamps to the bounds Main
' gives for precision 11 and scale 2, except while the attached _ddx context is loading. Most
' string setters truncate to a column length. Every setter passes the value through PropertyModify
' and then calls PropertyHasChanged when the value differs. The three nullable ids (pay frequency,
' pay method, province) also map zero to Nothing and can check that the referenced row exists
' through _ddx. Each of them owns a lazily loaded related object, which its load, unload and set
' methods keep in step with the id.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.DD.Common

Namespace DD.Employee

	Partial Public Class Employees
		Inherits DDbase

		''' <summary>
		''' Decimal setter pattern: input above or below the Main bounds is pulled to the nearest
		''' bound, but only when no _ddx is attached or it is not loading, so values read during a
		''' load are kept as they arrive.
		''' </summary>
		<DataMember()>
		Public Overridable Property medical As Decimal
			Get
				Return _medical
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				' PropertyModify runs after clamping, and its return value is compared and stored
				' without being clamped again.
				value = PropertyModify("medical", value)
				' Decimal equality ignores trailing zeros, so assigning 1.50 over a stored 1.5 is
				' no change and raises no notification.
				If _medical <> value Then
					_changed = True
				End If

				If _changed = True Then
					_medical = value
					PropertyHasChanged("medical")
				End If
			End Set
		End Property

		''' <summary>
		''' Plain integer with no range check; assigning the stored value again raises nothing.
		''' </summary>
		<DataMember()>
		Public Overridable Property medicalfundno As Integer
			Get
				Return _medicalfundno
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("medicalfundno", value)
				If _medicalfundno <> value Then
					_changed = True
				End If

				If _changed = True Then
					_medicalfundno = value
					PropertyHasChanged("medicalfundno")
				End If
			End Set
		End Property

		''' <summary>
		''' Input longer than 30 characters is cut to its first 30, e.g. a 35-character number keeps
		''' characters 1 to 30.
		''' </summary>
		<DataMember()>
		Public Overridable Property mobile As String
			Get
				Return _mobile
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 30 Then
					value = value.Substring(0, 30)
					' Truncation alone marks the property changed, so the notification fires even
					' when the shortened text equals what is already stored.
					_changed = True
				End If


				' PropertyModify sees the already truncated text, and whatever it returns is not
				' truncated again.
				value = PropertyModify("mobile", value)
				' Nothing is tested separately so that Equals is never called on a null string;
				' the comparison is case-sensitive, so "abc" replacing "ABC" counts as a change.
				If value Is Nothing Then
					If _mobile IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_mobile) Then
					_changed = True
				End If

				If _changed = True Then
					_mobile = value
					PropertyHasChanged("mobile")
				End If
			End Set
		End Property

		''' <summary>
		''' Same plain integer pattern as medicalfundno: only a differing value is stored and
		''' announced.
		''' </summary>
		<DataMember()>
		Public Overridable Property myteam As Integer
			Get
				Return _myteam
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("myteam", value)
				If _myteam <> value Then
					_changed = True
				End If

				If _changed = True Then
					_myteam = value
					PropertyHasChanged("myteam")
				End If
			End Set
		End Property

		<DataMember()>
		Public Overridable Property natureno As Integer
			Get
				Return _natureno
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("natureno", value)
				If _natureno <> value Then
					_changed = True
				End If

				If _changed = True Then
					_natureno = value
					PropertyHasChanged("natureno")
				End If
			End Set
		End Property

		''' <summary>
		''' No lower bound is enforced, so negative counts pass through unless PropertyModify alters
		''' them.
		''' </summary>
		<DataMember()>
		Public Overridable Property nochildren As Integer
			Get
				Return _nochildren
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("nochildren", value)
				If _nochildren <> value Then
					_changed = True
				End If

				If _changed = True Then
					_nochildren = value
					PropertyHasChanged("nochildren")
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the other string setters here, nota has no length cap; only the null-aware,
		''' case-sensitive comparison decides whether it changed.
		''' </summary>
		<DataMember()>
		Public Overridable Property nota As String
			Get
				Return _nota
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False


				value = PropertyModify("nota", value)
				If value Is Nothing Then
					If _nota IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_nota) Then
					_changed = True
				End If

				If _changed = True Then
					_nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property

		''' <summary>
		''' Clamped like medical, with the same exemption while _ddx is loading.
		''' </summary>
		<DataMember()>
		Public Overridable Property overholiday As Decimal
			Get
				Return _overholiday
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				value = PropertyModify("overholiday", value)
				If _overholiday <> value Then
					_changed = True
				End If

				If _changed = True Then
					_overholiday = value
					PropertyHasChanged("overholiday")
				End If
			End Set
		End Property

		<DataMember()>
		Public Overridable Property overnormal As Decimal
			Get
				Return _overnormal
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				value = PropertyModify("overnormal", value)
				If _overnormal <> value Then
					_changed = True
				End If

				If _changed = True Then
					_overnormal = value
					PropertyHasChanged("overnormal")
				End If
			End Set
		End Property

		''' <summary>
		''' Clamped and compared exactly like overholiday and overnormal.
		''' </summary>
		<DataMember()>
		Public Overridable Property oversaturday As Decimal
			Get
				Return _oversaturday
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				value = PropertyModify("oversaturday", value)
				If _oversaturday <> value Then
					_changed = True
				End If

				If _changed = True Then
					_oversaturday = value
					PropertyHasChanged("oversaturday")
				End If
			End Set
		End Property

		<DataMember()>
		Public Overridable Property oversunday As Decimal
			Get
				Return _oversunday
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				value = PropertyModify("oversunday", value)
				If _oversunday <> value Then
					_changed = True
				End If

				If _changed = True Then
					_oversunday = value
					PropertyHasChanged("oversunday")
				End If
			End Set
		End Property

		''' <summary>
		''' Capped at 20 characters; a 25-character input keeps its first 20 and is always reported
		''' as changed.
		''' </summary>
		<DataMember()>
		Public Overridable Property passportno As String
			Get
				Return _passportno
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 20 Then
					value = value.Substring(0, 20)
					_changed = True
				End If

				value = PropertyModify("passportno", value)
				If value Is Nothing Then
					If _passportno IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_passportno) Then
					_changed = True
				End If

				If _changed = True Then
					_passportno = value
					PropertyHasChanged("passportno")
				End If
			End Set
		End Property

		''' <summary>
		''' Capped at 30 characters; apart from truncation and PropertyModify, the string is stored
		''' exactly as given.
		''' </summary>
		<DataMember()>
		Public Overridable Property passw As String
			Get
				Return _passw
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 30 Then
					value = value.Substring(0, 30)
					_changed = True
				End If

				value = PropertyModify("passw", value)
				If value Is Nothing Then
					If _passw IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_passw) Then
					_changed = True
				End If

				If _changed = True Then
					_passw = value
					PropertyHasChanged("passw")
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable foreign key id for Emp_Pay_Frequency, where zero is treated as no reference.
		''' </summary>
		<DataMember()>
		Public Overridable Property payfrequencono() As System.Nullable(Of Integer)
			Get
				Return _payfrequencono
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				' Mapping 0 before PropertyModify means both the hook and the change check see
				' Nothing, e.g. going from 5 to 0 clears the id and raises one notification.
				If value.HasValue AndAlso value.Value = 0 Then value = Nothing
				Dim _changed As Boolean = False

				value = PropertyModify("payfrequencono", value)
				If value Is Nothing Then
					If _payfrequencono IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_payfrequencono) Then
					_changed = True
				End If

				If _changed = True Then
					' The existence check runs only for a changed, non-null id with a context
					' attached, not loading, and __checkForeignExists set. A missing row throws
					' DatabaseNotFoundException before any field is written, so the old id stays
					' in place.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
						If _ddx.Exists(Of Global.melredor.Employee.Emp_Pay_Frequency)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMP_PAY_FREQUENCY #{0} Does Not Exist In Database [Employees]", value))
					End If

					' Dropping the held related object makes the next Payfrequenco access load the
					' row for the new id instead of returning a stale one.
					_Payfrequenco = Nothing
					_payfrequencono = value
					PropertyHasChanged("payfrequencono")
				End If
			End Set
		End Property
		''' <summary>
		''' Lazy accessor: with no id it returns Nothing, and with an id but nothing loaded it loads
		''' through loadPayfrequenco under __AutoLoad or throws otherwise. If _ddx is missing under
		''' __AutoLoad, the load returns silently and this getter yields Nothing.
		''' </summary>
		<JsonIgnore()>
		<Browsable(True)>
		<IgnoreDataMember()>
		Public Overridable ReadOnly Property Payfrequenco() As Global.melredor.Employee.Emp_Pay_Frequency
			Get
				If _payfrequencono Is Nothing Then Return Nothing
				If _Payfrequenco Is Nothing Then
					If __AutoLoad = True Then
						loadPayfrequenco()
					Else
						Throw New Exception("Attempted to access Payfrequenco before calling loadPayfrequenco [EMP_PAY_FREQUENCY]")
					End If
				End If
				Return _Payfrequenco
			End Get
		End Property
		''' <summary>
		''' Text form of the id for display, Nothing when unset, e.g. 7 gives "7".
		''' </summary>
		Public ReadOnly Property payfrequencono_NiceID As String
			Get
				If payfrequencono Is Nothing Then Return Nothing
				Return payfrequencono.ToString
			End Get
		End Property
		''' <summary>
		''' Reports only whether an object is held; it does not check that the object's key matches
		''' payfrequencono.
		''' </summary>
		Public Function isloadedPayfrequenco() As Boolean
			If _Payfrequenco Is Nothing Then Return False
			Return True
		End Function
		''' <summary>
		''' Leaves payfrequencono untouched and raises no notification; the next Payfrequenco access
		''' loads again.
		''' </summary>
		Public Sub unloadPayfrequenco()
			_Payfrequenco = Nothing
		End Sub
		''' <summary>
		''' reload forces a fresh fetch even when a matching object is held; cached chooses
		''' ddx.LoadCached over ddx.Load.
		''' </summary>
		Public Sub loadPayfrequenco(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx = _ddx
			' Without a context, autoload mode quietly skips loading so lazy getters stay usable,
			' while explicit use without autoload throws.
			If ddx Is Nothing Then
				If __AutoLoad = True Then
					Return
				Else
					Throw New Exception("_ddx DataContext not set - loadPayfrequenco")
				End If
			End If

			' No id means no related object, so any held one is dropped rather than left pointing
			' at an old row.
			If _payfrequencono Is Nothing Then
				_Payfrequenco = Nothing
				Return
			End If

			' Without reload, a held object is kept only if its __primarykey equals the current
			' id; a mismatch falls through and fetches again.
			If _Payfrequenco IsNot Nothing AndAlso reload = False Then
				If _Payfrequenco Is Nothing OrElse _Payfrequenco.__primarykey <> _payfrequencono Then
				Else
					Return
				End If
			End If

			If cached = True Then
				_Payfrequenco = ddx.LoadCached(Of Global.melredor.Employee.Emp_Pay_Frequency)(_payfrequencono)
			Else
				_Payfrequenco = ddx.Load(Of Global.melredor.Employee.Emp_Pay_Frequency)(_payfrequencono)
			End If
		End Sub
		''' <summary>
		''' Assigns the related object and keeps payfrequencono in step. It writes the fields
		''' directly, so PropertyModify and the existence check in the payfrequencono setter are
		''' bypassed.
		''' </summary>
		Public Sub setPayfrequenco(ob As Global.melredor.Employee.Emp_Pay_Frequency)
			Dim _changed As Boolean
			' First guess at change: a reference other than the loaded one, or nothing loaded yet,
			' counts as a change.
			If isloadedPayfrequenco() = True Then
				If Payfrequenco IsNot ob Then
					_changed = True
				Else
					_changed = False
				End If
			Else
				_changed = True
			End If


			_Payfrequenco = ob
			' Passing Nothing clears the id, and the notification then depends on the first guess,
			' so clearing when nothing was loaded still fires.
			If ob Is Nothing Then
				_payfrequencono = Nothing
			ElseIf _payfrequencono IsNot Nothing AndAlso _payfrequencono = ob.__primarykey Then
				_changed = False
			Else
				' Convert.ToInt32 turns the object's key into the Integer id stored in the
				' nullable field.
				_payfrequencono = Convert.ToInt32(ob.__primarykey)
				_changed = True
			End If

			If _changed = True Then
				PropertyHasChanged("payfrequencono")
			End If
		End Sub

		''' <summary>
		''' Same zero-to-Nothing mapping, existence check and cache reset as payfrequencono,
		''' targeting Emp_Paymethod.
		''' </summary>
		<DataMember()>
		Public Overridable Property paymethodno() As System.Nullable(Of Integer)
			Get
				Return _paymethodno
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				If value.HasValue AndAlso value.Value = 0 Then value = Nothing
				Dim _changed As Boolean = False

				value = PropertyModify("paymethodno", value)
				If value Is Nothing Then
					If _paymethodno IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_paymethodno) Then
					_changed = True
				End If

				If _changed = True Then
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
						If _ddx.Exists(Of Global.melredor.Employee.Emp_Paymethod)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMP_PAYMETHOD #{0} Does Not Exist In Database [Employees]", value))
					End If

					_Paymethod = Nothing
					_paymethodno = value
					PropertyHasChanged("paymethodno")
				End If
			End Set
		End Property
		''' <summary>
		''' Lazy Paymethod accessor with the same autoload-or-throw rule as Payfrequenco.
		''' </summary>
		<IgnoreDataMember()>
		<JsonIgnore()>
		<Browsable(True)>
		Public Overridable ReadOnly Property Paymethod() As Global.melredor.Employee.Emp_Paymethod
			Get
				If _paymethodno Is Nothing Then Return Nothing
				If _Paymethod Is Nothing Then
					If __AutoLoad = True Then
						loadPaymethod()
					Else
						Throw New Exception("Attempted to access Paymethod before calling loadPaymethod [EMP_PAYMETHOD]")
					End If
				End If
				Return _Paymethod
			End Get
		End Property
		Public ReadOnly Property paymethodno_NiceID As String
			Get
				If paymethodno Is Nothing Then Return Nothing
				Return paymethodno.ToString
			End Get
		End Property
		Public Function isloadedPaymethod() As Boolean
			If _Paymethod Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadPaymethod()
			_Paymethod = Nothing
		End Sub
		''' <summary>
		''' Same early exits, key match test and choice between LoadCached and Load as
		''' loadPayfrequenco.
		''' </summary>
		Public Sub loadPaymethod(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx = _ddx
			If ddx Is Nothing Then
				If __AutoLoad = True Then
					Return
				Else
					Throw New Exception("_ddx DataContext not set - loadPaymethod")
				End If
			End If

			If _paymethodno Is Nothing Then
				_Paymethod = Nothing
				Return
			End If

			If _Paymethod IsNot Nothing AndAlso reload = False Then
				If _Paymethod Is Nothing OrElse _Paymethod.__primarykey <> _paymethodno Then
				Else
					Return
				End If
			End If

			If cached = True Then
				_Paymethod = ddx.LoadCached(Of Global.melredor.Employee.Emp_Paymethod)(_paymethodno)
			Else
				_Paymethod = ddx.Load(Of Global.melredor.Employee.Emp_Paymethod)(_paymethodno)
			End If
		End Sub
		''' <summary>
		''' Mirrors setPayfrequenco, including writing _paymethodno directly instead of going
		''' through its setter.
		''' </summary>
		Public Sub setPaymethod(ob As Global.melredor.Employee.Emp_Paymethod)
			Dim _changed As Boolean
			If isloadedPaymethod() = True Then
				If Paymethod IsNot ob Then
					_changed = True
				Else
					_changed = False
				End If
			Else
				_changed = True
			End If


			_Paymethod = ob
			If ob Is Nothing Then
				_paymethodno = Nothing
			ElseIf _paymethodno IsNot Nothing AndAlso _paymethodno = ob.__primarykey Then
				_changed = False
			Else
				_paymethodno = Convert.ToInt32(ob.__primarykey)
				_changed = True
			End If

			If _changed = True Then
				PropertyHasChanged("paymethodno")
			End If
		End Sub

		''' <summary>
		''' Plain integer; unlike the nullable ids here it has no lookup or existence check, and 0
		''' is stored as is.
		''' </summary>
		<DataMember()>
		Public Overridable Property paytaxno As Integer
			Get
				Return _paytaxno
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("paytaxno", value)
				If _paytaxno <> value Then
					_changed = True
				End If

				If _changed = True Then
					_paytaxno = value
					PropertyHasChanged("paytaxno")
				End If
			End Set
		End Property

		''' <summary>
		''' Clamped like the other Decimal amounts before PropertyModify runs.
		''' </summary>
		<DataMember()>
		Public Overridable Property pension As Decimal
			Get
				Return _pension
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				value = PropertyModify("pension", value)
				If _pension <> value Then
					_changed = True
				End If

				If _changed = True Then
					_pension = value
					PropertyHasChanged("pension")
				End If
			End Set
		End Property

		''' <summary>
		''' No comparison is made, so every assignment, even of the same array or Nothing, stores
		''' the value and raises a notification.
		''' </summary>
		<DataMember()>
		Public Overridable Property photo As Byte()
			Get
				Return _photo
			End Get
			Set(ByVal value As Byte())
				Dim _changed As Boolean = False
				value = PropertyModify("photo", value)
				_changed = True

				If _changed = True Then
					_photo = value
					PropertyHasChanged("photo")
				End If
			End Set
		End Property

		''' <summary>
		''' Capped at 12 characters, e.g. a 15-character code keeps its first 12 and is reported as
		''' changed.
		''' </summary>
		<DataMember()>
		Public Overridable Property postalcode As String
			Get
				Return _postalcode
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 12 Then
					value = value.Substring(0, 12)
					_changed = True
				End If


				value = PropertyModify("postalcode", value)
				If value Is Nothing Then
					If _postalcode IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_postalcode) Then
					_changed = True
				End If

				If _changed = True Then
					_postalcode = value
					PropertyHasChanged("postalcode")
				End If
			End Set
		End Property

		''' <summary>
		''' Capped at 255 characters; shorter text is compared case-sensitively before storing.
		''' </summary>
		<DataMember()>
		Public Overridable Property previousemployer As String
			Get
				Return _previousemployer
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					_changed = True
				End If


				value = PropertyModify("previousemployer", value)
				If value Is Nothing Then
					If _previousemployer IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_previousemployer) Then
					_changed = True
				End If

				If _changed = True Then
					_previousemployer = value
					PropertyHasChanged("previousemployer")
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable id for C_Province, with the same zero-to-Nothing mapping and optional existence
		''' check as payfrequencono.
		''' </summary>
		<DataMember()>
		Public Overridable Property provinceno() As System.Nullable(Of Integer)
			Get
				Return _provinceno
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				If value.HasValue AndAlso value.Value = 0 Then value = Nothing
				Dim _changed As Boolean = False

				value = PropertyModify("provinceno", value)
				If value Is Nothing Then
					If _provinceno IsNot Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_provinceno) Then
					_changed = True
				End If

				If _changed = True Then
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
						If _ddx.Exists(Of Global.melredor.Common.C_Province)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_PROVINCE #{0} Does Not Exist In Database [Employees]", value))
					End If

					_Province = Nothing
					_provinceno = value
					PropertyHasChanged("provinceno")
				End If
			End Set
		End Property
		''' <summary>
		''' Lazy Province accessor; throws when nothing is loaded and __AutoLoad is off.
		''' </summary>
		<JsonIgnore()>
		<Browsable(True)>
		<IgnoreDataMember()>
		Public Overridable ReadOnly Property Province() As Global.melredor.Common.C_Province
			Get
				If _provinceno Is Nothing Then Return Nothing
				If _Province Is Nothing Then
					If __AutoLoad = True Then
						loadProvince()
					Else
						Throw New Exception("Attempted to access Province before calling loadProvince [C_PROVINCE]")
					End If
				End If
				Return _Province
			End Get
		End Property
		Public ReadOnly Property provinceno_NiceID As String
			Get
				If provinceno Is Nothing Then Return Nothing
				Return provinceno.ToString
			End Get
		End Property
		Public Function isloadedProvince() As Boolean
			If _Province Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadProvince()
			_Province = Nothing
		End Sub
		''' <summary>
		''' Follows loadPayfrequenco: it returns early for no context, no id or a held object with a
		''' matching key, and otherwise fetches through LoadCached or Load.
		''' </summary>
		Public Sub loadProvince(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx = _ddx
			If ddx Is Nothing Then
				If __AutoLoad = True Then
					Return
				Else
					Throw New Exception("_ddx DataContext not set - loadProvince")
				End If
			End If

			If _provinceno Is Nothing Then
				_Province = Nothing
				Return
			End If

			If _Province IsNot Nothing AndAlso reload = False Then
				If _Province Is Nothing OrElse _Province.__primarykey <> _provinceno Then
				Else
					Return
				End If
			End If

			If cached = True Then
				_Province = ddx.LoadCached(Of Global.melredor.Common.C_Province)(_provinceno)
			Else
				_Province = ddx.Load(Of Global.melredor.Common.C_Province)(_provinceno)
			End If
		End Sub
		''' <summary>
		''' Assigns the province object and syncs provinceno without calling its setter, so no
		''' existence check runs.
		''' </summary>
		Public Sub setProvince(ob As Global.melredor.Common.C_Province)
			Dim _changed As Boolean
			If isloadedProvince() = True Then
				If Province IsNot ob Then
					_changed = True
				Else
					_changed = False
				End If
			Else
				_changed = True
			End If


			_Province = ob
			If ob Is Nothing Then
				_provinceno = Nothing
			ElseIf _provinceno IsNot Nothing AndAlso _provinceno = ob.__primarykey Then
				_changed = False
			Else
				_provinceno = Convert.ToInt32(ob.__primarykey)
				_changed = True
			End If

			If _changed = True Then
				PropertyHasChanged("provinceno")
			End If
		End Sub

		''' <summary>
		''' Plain integer, stored and announced only when it differs.
		''' </summary>
		<DataMember()>
		Public Overridable Property provpensfund As Integer
			Get
				Return _provpensfund
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("provpensfund", value)
				If _provpensfund <> value Then
					_changed = True
				End If

				If _changed = True Then
					_provpensfund = value
					PropertyHasChanged("provpensfund")
				End If
			End Set
		End Property

		<DataMember()>
		Public Overridable Property race As Integer
			Get
				Return _race
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("race", value)
				If _race <> value Then
					_changed = True
				End If

				If _changed = True Then
					_race = value
					PropertyHasChanged("race")
				End If
			End Set
		End Property

		''' <summary>
		''' Plain integer with no lookup, unlike provinceno.
		''' </summary>
		<DataMember()>
		Public Overridable Property revenueoffice As Integer
			Get
				Return _revenueoffice
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False


				value = PropertyModify("revenueoffice", value)
				If _revenueoffice <> value Then
					_changed = True
				End If

				If _changed = True Then
					_revenueoffice = value
					PropertyHasChanged("revenueoffice")
				End If
			End Set
		End Property

		''' <summary>
		''' Clamped with the same range and loading exemption as medical.
		''' </summary>
		<DataMember()>
		Public Overridable Property salestarget As Decimal
			Get
				Return _salestarget
			End Get
			Set(ByVal value As Decimal)
				Dim _changed As Boolean = False
				If value > Main.MaxValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(11, 2)
					End If
				End If
				If value < Main.MinValuePrecisionScale(11, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(11, 2)
					End If
				End If

				value = PropertyModify("salestarget", value)
				If _salestarget <> value Then
					_changed = True
				End If

				If _changed = True Then
					_salestarget = value
					PropertyHasChanged("salestarget")
				End If
			End Set
		End Property


	End Class

End Namespace
