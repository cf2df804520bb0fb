' Holds one block of the employee record's column properties, plus the lazy links from its
' country, department and city keys to their lookup objects. Each setter follows the same path.
' Where a limit applies, it first trims or clamps the incoming value. It then passes the value
' through PropertyModify, compares it with the backing field, and only on a real difference stores
' it and calls PropertyHasChanged with the column name. The key setters also check through the
' _ddx context that the referenced row exists, and they drop any cached lookup object. The load,
' set, isloaded and unload members share those cached objects, so a lookup must be loaded, or
' __AutoLoad enabled, before its read-only property is read.
Imports melredor.DD.Common
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace DD.Employee
Partial Public Class Employees
	Inherits DDbase
	



	#Region " ++++++++++++++ PROPERTYS ++++++++++++++ "

	''' <summary>
	''' Fills _City from the context for the current _cityno. With reload False and a City already
	''' held whose __primarykey matches _cityno, no query runs; reload True forces a fresh read.
	''' cached switches the read from Load to the context's LoadCached method.
	''' </summary>
	Public Overloads Sub loadCity(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim db As MelreDorContext = _ddx

		If db Is Nothing Then
			' With __AutoLoad on, a missing context is not an error: the load just returns and the
			' cached object stays unset.
			If __AutoLoad Then Exit Sub 'Silently abort autoload
			Throw New Exception("_ddx DataContext not set - loadCity")
		End If

		' A cleared key also clears any held object, so City cannot keep pointing at a town the
		' record no longer references.
		If Not Me._cityno.HasValue Then
			Me._City = Nothing
			Exit Sub
		End If
		' The key is compared only when an object is present and reload is False; a matching key
		' skips the database, while a mismatch falls through to a fresh load.
		If Not Me._City Is Nothing Then
			If Not reload Then
				If Me._City Is Nothing OrElse Me._City.__primarykey <> Me._cityno Then
				Else
					Exit Sub 'Correct City already loaded
				End If
			End If
		End If
		If cached Then
			Me._City = db.LoadCached(Of melredor.Common.C_Town)(Me._cityno)
		Else
			Me._City = db.Load(Of melredor.Common.C_Town)(Me._cityno)
		End If

	End Sub
	''' <summary>
	''' Links a town object directly by writing both _City and _cityno, so no PropertyModify call,
	''' existence check or 0-to-Nothing conversion happens here.
	''' </summary>
	Public Sub setCity(ByVal ob As melredor.Common.C_Town)
		Dim changed As Boolean
		' First estimate of whether anything changed: if no town was loaded yet, assume a change,
		' otherwise compare by reference. The key checks below replace this estimate whenever ob
		' is not Nothing.
		If isloadedCity() Then
			If Me.City IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		Me._City = ob
		' Passing Nothing unlinks the town; if no City was loaded before, this still reports a
		' change even when _cityno was already empty.
		If ob Is Nothing Then
			Me._cityno = Nothing
		Else
			' A matching key means no notification even when ob is a different instance, e.g. a
			' freshly loaded copy of town 7 replacing an older copy of town 7.
			If Me._cityno.HasValue AndAlso Me._cityno = ob.__primarykey Then
				changed = False ' OK allready set
			Else
				' __primarykey goes through Convert.ToInt32, so the lookup's key must convert to a
				' 32-bit integer or this call throws.
				Me._cityno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		' The change is reported under the key column name cityno, not under the object name.
		If changed Then
			PropertyHasChanged("cityno")

		End If
	End Sub
	''' <summary>
	''' Decimal with precision 8, scale 2 bounds; out-of-range input is clamped to the bound from
	''' Main.MaxValuePrecisionScale or Main.MinValuePrecisionScale instead of raising an error.
	''' </summary>
	<DataMember()>
	Public Overridable Property comm_per() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

			' Clamping is skipped while the context is loading, so values read back from the
			' database are stored as they arrive; with no context at all, clamping always applies.
			If value > Main.MaxValuePrecisionScale(8, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MaxValuePrecisionScale(8, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(8, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MinValuePrecisionScale(8, 2)
				End If
			End If

			' PropertyModify runs after clamping, and its result is not checked against the range
			' again, so whatever it returns is stored as is.
			value = PropertyModify("comm_per", value)

			' Equal values do nothing, so assigning the current amount raises no change
			' notification.
			If Me._comm_per <> value Then changed = True

			If changed Then
				Me._comm_per = value

				PropertyHasChanged("comm_per")

			End If
		End Set
		Get
			Return Me._comm_per
		End Get

	End Property

	''' <summary>
	''' Same pattern as comm_per, but with the wider precision 11, scale 2 bounds.
	''' </summary>
	<DataMember()>
	Public Overridable Property commissionl2() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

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

			value = PropertyModify("commissionl2", value)

			If Me._commissionl2 <> value Then changed = True

			If changed Then
				Me._commissionl2 = value

				PropertyHasChanged("commissionl2")

			End If
		End Set
		Get
			Return Me._commissionl2
		End Get

	End Property

	''' <summary>
	''' Shares commissionl2's precision 11, scale 2 bounds; each setter reports only its own column
	''' name.
	''' </summary>
	<DataMember()>
	Public Overridable Property commissionl3() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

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

			value = PropertyModify("commissionl3", value)

			If Me._commissionl3 <> value Then changed = True

			If changed Then
				Me._commissionl3 = value

				PropertyHasChanged("commissionl3")

			End If
		End Set
		Get
			Return Me._commissionl3
		End Get

	End Property

	''' <summary>
	''' Boolean flag with no range check; only PropertyModify can alter the assigned value before
	''' the comparison.
	''' </summary>
	<DataMember()>
	Public Overridable Property contractworker() As System.Boolean
		Set(ByVal value As System.Boolean)
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("contractworker", value)

			If Me._contractworker <> value Then changed = True

			If changed Then
				Me._contractworker = value

				PropertyHasChanged("contractworker")

			End If
		End Set
		Get
			Return Me._contractworker
		End Get

	End Property

	''' <summary>
	''' Nullable foreign key to a C_Country row; its setter normalises and validates the key and
	''' drops the cached Country object.
	''' </summary>
	<DataMember()>
	Public Overridable Property countryno() As System.Nullable(Of Integer)
		Get
			Return Me._countryno
		End Get
		Set(value As System.Nullable(Of Integer))
			Dim changed As Boolean

			' 0 is treated as no country, so assigning 0 stores Nothing and, if a key was set,
			' reports a change. For a Nothing value the comparison yields Nothing, which the If
			' treats as False, so it stays Nothing.
			If value = 0 Then value = Nothing
			changed = False

			' Normalisation happens before PropertyModify, so a 0 returned by PropertyModify
			' itself is kept.
			value = PropertyModify("countryno", value)

			If value Is Nothing Then
				If Me._countryno.HasValue Then changed = True
			Else
				' Nullable Equals compares the wrapped integers, so assigning 5 over 5 does
				' nothing, while 5 over Nothing counts as a change.
				If Not value.Equals(Me._countryno) Then changed = True
			End If

			If changed Then
				If Not _ddx Is Nothing Then
					' The existence check runs only for a non-empty key, outside loading and when
					' __checkForeignExists is set. It throws before any field changes, so a
					' rejected key leaves both _countryno and _Country untouched.
					If value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of melredor.Common.C_Country)(value) Then Throw New DatabaseNotFoundException(String.Format("C_COUNTRY #{0} Does Not Exist In Database [Employees]", value))
				End If
				' The old Country object is dropped before the new key is stored, so the next read
				' of Country loads the row for the new key instead of returning the old one.
				Me._Country = Nothing
				Me._countryno = value

				PropertyHasChanged("countryno")

			End If
		End Set
	End Property

	''' <summary>
	''' Read-only access to the referenced country, kept out of JSON and data contract output so
	''' that only countryno is serialised.
	''' </summary>
	<Browsable(True), JsonIgnore(), IgnoreDataMember()>
	Public Overridable ReadOnly Property Country() As melredor.Common.C_Country
		Get
			' Without a key the result is Nothing and no load is attempted.
			If Not Me._countryno.HasValue Then Return Nothing
			If Me._Country Is Nothing Then
				' With __AutoLoad on, the getter loads on demand; if _ddx is not set, loadCountry
				' returns silently and the getter returns Nothing. With __AutoLoad off, reading
				' before loadCountry throws.
				If __AutoLoad Then
					loadCountry()
				Else
					Throw New Exception("Attempted to access Country before calling loadCountry [C_COUNTRY]")
				End If
			End If

			Return Me._Country
		End Get
	End Property

	''' <summary>
	''' Text form of the key, e.g. 42 gives "42"; Nothing when no country is set.
	''' </summary>
	Public ReadOnly Property countryno_NiceID() As String
		Get
			If Not countryno.HasValue Then Return Nothing
			Return countryno.ToString
		End Get
	End Property

	''' <summary>
	''' Reports only whether an object is cached, not whether it matches the current countryno.
	''' </summary>
	Public Function isloadedCountry() As Boolean
		If Me._Country Is Nothing Then Return False
		Return True
	End Function

	''' <summary>
	''' Drops the cached object but keeps countryno, so the next Country read either reloads it or
	''' throws, depending on __AutoLoad.
	''' </summary>
	Public Sub unloadCountry()
		Me._Country = Nothing
	End Sub


	''' <summary>
	''' Country counterpart of loadCity, with the same reload and cached rules and the same silent
	''' exit under __AutoLoad.
	''' </summary>
	Public Overloads Sub loadCountry(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim db As MelreDorContext = _ddx

		If db Is Nothing Then
			If __AutoLoad Then Exit Sub 'Silently abort autoload
			Throw New Exception("_ddx DataContext not set - loadCountry")
		End If

		If Not Me._countryno.HasValue Then
			Me._Country = Nothing
			Exit Sub
		End If
		If Not Me._Country Is Nothing Then
			If Not reload Then
				If Me._Country Is Nothing OrElse Me._Country.__primarykey <> Me._countryno Then
				Else
					Exit Sub 'Correct Country already loaded
				End If
			End If
		End If
		If cached Then
			Me._Country = db.LoadCached(Of melredor.Common.C_Country)(Me._countryno)
		Else
			Me._Country = db.Load(Of melredor.Common.C_Country)(Me._countryno)
		End If

	End Sub
	''' <summary>
	''' For a non-empty ob, only a moved key triggers the notification; for Nothing, the earlier
	''' loaded-and-same-reference check decides. Like setCity, it skips the existence check and
	''' PropertyModify.
	''' </summary>
	Public Sub setCountry(ByVal ob As melredor.Common.C_Country)
		Dim changed As Boolean
		If isloadedCountry() Then
			If Me.Country IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		Me._Country = ob
		If ob Is Nothing Then
			Me._countryno = Nothing
		Else
			If Me._countryno.HasValue AndAlso Me._countryno = ob.__primarykey Then
				changed = False ' OK allready set
			Else
				Me._countryno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("countryno")

		End If
	End Sub
	''' <summary>
	''' Nullable date with no range check; assigning Nothing clears it and reports a change only if
	''' a date was set.
	''' </summary>
	<DataMember()>
	Public Overridable Property datedischarge() As System.Nullable(Of System.DateTime)
		Set(ByVal value As System.Nullable(Of System.DateTime))
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("datedischarge", value)

			If value Is Nothing Then
				If Me._datedischarge.HasValue Then changed = True
			Else
				' DateTime equality compares ticks only, so a value that differs just in
				' DateTimeKind counts as unchanged.
				If Not value.Equals(Me._datedischarge) Then changed = True
			End If

			If changed Then
				Me._datedischarge = value

				PropertyHasChanged("datedischarge")

			End If
		End Set
		Get
			Return Me._datedischarge
		End Get

	End Property

	<DataMember()>
	Public Overridable Property datehire() As System.Nullable(Of System.DateTime)
		Set(ByVal value As System.Nullable(Of System.DateTime))
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("datehire", value)

			If value Is Nothing Then
				If Me._datehire.HasValue Then changed = True
			Else
				If Not value.Equals(Me._datehire) Then changed = True
			End If

			If changed Then
				Me._datehire = value

				PropertyHasChanged("datehire")

			End If
		End Set
		Get
			Return Me._datehire
		End Get

	End Property

	<DataMember()>
	Public Overridable Property datelastincrease() As System.Nullable(Of System.DateTime)
		Set(ByVal value As System.Nullable(Of System.DateTime))
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("datelastincrease", value)

			If value Is Nothing Then
				If Me._datelastincrease.HasValue Then changed = True
			Else
				If Not value.Equals(Me._datelastincrease) Then changed = True
			End If

			If changed Then
				Me._datelastincrease = value

				PropertyHasChanged("datelastincrease")

			End If
		End Set
		Get
			Return Me._datelastincrease
		End Get

	End Property

	''' <summary>
	''' Uses the narrow precision 5, scale 2 bounds, the same as hrsperday.
	''' </summary>
	<DataMember()>
	Public Overridable Property dayspermonth() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

			If value > Main.MaxValuePrecisionScale(5, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MaxValuePrecisionScale(5, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(5, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MinValuePrecisionScale(5, 2)
				End If
			End If

			value = PropertyModify("dayspermonth", value)

			If Me._dayspermonth <> value Then changed = True

			If changed Then
				Me._dayspermonth = value

				PropertyHasChanged("dayspermonth")

			End If
		End Set
		Get
			Return Me._dayspermonth
		End Get

	End Property

	''' <summary>
	''' Text column capped at 30 characters; longer input is cut, not rejected.
	''' </summary>
	<DataMember()>
	Public Overridable Property deductiontype() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				' A 35-character value keeps its first 30 characters. Because changed is set here,
				' a truncated assignment reports a change even when the cut text equals the stored
				' one.
				If Len(value) > 30 Then
					value = value.Substring(0, 30)
					changed = True
				End If
			End If
			' PropertyModify sees the truncated text, and its result is not truncated again.
			value = PropertyModify("deductiontype", value)

			If value Is Nothing Then
				If Me._deductiontype IsNot Nothing Then changed = True
			Else
				' String.Equals is ordinal and case-sensitive, so "Tax" replacing "tax" counts as
				' a change; an empty string is also not equal to Nothing.
				If Not value.Equals(Me._deductiontype) Then changed = True
			End If

			If changed Then
				Me._deductiontype = value

				PropertyHasChanged("deductiontype")

			End If
		End Set
		Get
			Return Me._deductiontype
		End Get

	End Property

	''' <summary>
	''' Same rules as countryno, against C_Department: 0 becomes Nothing, existence is checked
	''' outside loading, and the cached Department is cleared on change.
	''' </summary>
	<DataMember()>
	Public Overridable Property departmentno() As System.Nullable(Of Integer)
		Get
			Return Me._departmentno
		End Get
		Set(value As System.Nullable(Of Integer))
			Dim changed As Boolean

			If value = 0 Then value = Nothing
			changed = False

			value = PropertyModify("departmentno", value)

			If value Is Nothing Then
				If Me._departmentno.HasValue Then changed = True
			Else
				If Not value.Equals(Me._departmentno) Then changed = True
			End If

			If changed Then
				If Not _ddx Is Nothing Then
					' When this throws, the message carries the missing key and the record's
					' fields are unchanged.
					If value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of melredor.Common.C_Department)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DEPARTMENT #{0} Does Not Exist In Database [Employees]", value))
				End If
				Me._Department = Nothing
				Me._departmentno = value

				PropertyHasChanged("departmentno")

			End If
		End Set
	End Property

	''' <summary>
	''' Behaves like Country: Nothing without a key, loads on demand under __AutoLoad, and otherwise
	''' requires loadDepartment first.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()>
	Public Overridable ReadOnly Property Department() As melredor.Common.C_Department
		Get
			If Not Me._departmentno.HasValue Then Return Nothing
			If Me._Department Is Nothing Then
				If __AutoLoad Then
					loadDepartment()
				Else
					Throw New Exception("Attempted to access Department before calling loadDepartment [C_DEPARTMENT]")
				End If
			End If

			Return Me._Department
		End Get
	End Property

	Public ReadOnly Property departmentno_NiceID() As String
		Get
			If Not departmentno.HasValue Then Return Nothing
			Return departmentno.ToString
		End Get
	End Property

	Public Function isloadedDepartment() As Boolean
		If Me._Department Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadDepartment()
		Me._Department = Nothing
	End Sub


	''' <summary>
	''' With reload True the department is read again, even when the cached object already matches
	''' departmentno.
	''' </summary>
	Public Overloads Sub loadDepartment(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim db As MelreDorContext = _ddx

		If db Is Nothing Then
			If __AutoLoad Then Exit Sub 'Silently abort autoload
			Throw New Exception("_ddx DataContext not set - loadDepartment")
		End If

		If Not Me._departmentno.HasValue Then
			Me._Department = Nothing
			Exit Sub
		End If
		If Not Me._Department Is Nothing Then
			If Not reload Then
				If Me._Department Is Nothing OrElse Me._Department.__primarykey <> Me._departmentno Then
				Else
					Exit Sub 'Correct department already loaded
				End If
			End If
		End If
		If cached Then
			Me._Department = db.LoadCached(Of melredor.Common.C_Department)(Me._departmentno)
		Else
			Me._Department = db.Load(Of melredor.Common.C_Department)(Me._departmentno)
		End If

	End Sub
	''' <summary>
	''' Links a department object without the existence check or PropertyModify that the
	''' departmentno setter applies.
	''' </summary>
	Public Sub setDepartment(ByVal ob As melredor.Common.C_Department)
		Dim changed As Boolean
		If isloadedDepartment() Then
			If Me.Department IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		Me._Department = ob
		If ob Is Nothing Then
			Me._departmentno = Nothing
		Else
			If Me._departmentno.HasValue AndAlso Me._departmentno = ob.__primarykey Then
				changed = False ' OK allready set
			Else
				Me._departmentno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("departmentno")

		End If
	End Sub
	''' <summary>
	''' Plain integer with no range limits; 0 is stored as 0, unlike in the nullable key setters.
	''' </summary>
	<DataMember()>
	Public Overridable Property diary() As System.Int32
		Set(ByVal value As System.Int32)
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("diary", value)

			If Me._diary <> value Then changed = True

			If changed Then
				Me._diary = value

				PropertyHasChanged("diary")

			End If
		End Set
		Get
			Return Me._diary
		End Get

	End Property

	''' <summary>
	''' 30-character cap, with the same truncation and comparison rules as deductiontype.
	''' </summary>
	<DataMember()>
	Public Overridable Property directiveno() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 30 Then
					value = value.Substring(0, 30)
					changed = True
				End If
			End If
			value = PropertyModify("directiveno", value)

			If value Is Nothing Then
				If Me._directiveno IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._directiveno) Then changed = True
			End If

			If changed Then
				Me._directiveno = value

				PropertyHasChanged("directiveno")

			End If
		End Set
		Get
			Return Me._directiveno
		End Get

	End Property

	<DataMember()>
	Public Overridable Property editdate() As System.Nullable(Of System.DateTime)
		Set(ByVal value As System.Nullable(Of System.DateTime))
			' Code to run before setting value

			Dim changed As Boolean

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
		Get
			Return Me._editdate
		End Get

	End Property

	''' <summary>
	''' Capped at 20 characters before PropertyModify sees the value.
	''' </summary>
	<DataMember()>
	Public Overridable Property empcode() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 20 Then
					value = value.Substring(0, 20)
					changed = True
				End If
			End If
			value = PropertyModify("empcode", value)

			If value Is Nothing Then
				If Me._empcode IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._empcode) Then changed = True
			End If

			If changed Then
				Me._empcode = value

				PropertyHasChanged("empcode")

			End If
		End Set
		Get
			Return Me._empcode
		End Get

	End Property

	''' <summary>
	''' Capped at 70 characters before PropertyModify sees the value.
	''' </summary>
	<DataMember()>
	Public Overridable Property firstname() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 70 Then
					value = value.Substring(0, 70)
					changed = True
				End If
			End If
			value = PropertyModify("firstname", value)

			If value Is Nothing Then
				If Me._firstname IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._firstname) Then changed = True
			End If

			If changed Then
				Me._firstname = value

				PropertyHasChanged("firstname")

			End If
		End Set
		Get
			Return Me._firstname
		End Get

	End Property

	''' <summary>
	''' Capped at one character, so "Female" is stored as "F".
	''' </summary>
	<DataMember()>
	Public Overridable Property gender() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 1 Then
					value = value.Substring(0, 1)
					changed = True
				End If
			End If
			value = PropertyModify("gender", value)

			If value Is Nothing Then
				If Me._gender IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._gender) Then changed = True
			End If

			If changed Then
				Me._gender = value

				PropertyHasChanged("gender")

			End If
		End Set
		Get
			Return Me._gender
		End Get

	End Property

	''' <summary>
	''' Capped at 30 characters, like the other free-text fields in this block.
	''' </summary>
	<DataMember()>
	Public Overridable Property homephone() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 30 Then
					value = value.Substring(0, 30)
					changed = True
				End If
			End If
			value = PropertyModify("homephone", value)

			If value Is Nothing Then
				If Me._homephone IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._homephone) Then changed = True
			End If

			If changed Then
				Me._homephone = value

				PropertyHasChanged("homephone")

			End If
		End Set
		Get
			Return Me._homephone
		End Get

	End Property

	''' <summary>
	''' Clamped to the precision 9, scale 2 bounds unless the context is loading.
	''' </summary>
	<DataMember()>
	Public Overridable Property hourlyrate() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

			If value > Main.MaxValuePrecisionScale(9, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MaxValuePrecisionScale(9, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(9, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MinValuePrecisionScale(9, 2)
				End If
			End If

			value = PropertyModify("hourlyrate", value)

			If Me._hourlyrate <> value Then changed = True

			If changed Then
				Me._hourlyrate = value

				PropertyHasChanged("hourlyrate")

			End If
		End Set
		Get
			Return Me._hourlyrate
		End Get

	End Property

	<DataMember()>
	Public Overridable Property hrsperday() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

			If value > Main.MaxValuePrecisionScale(5, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MaxValuePrecisionScale(5, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(5, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MinValuePrecisionScale(5, 2)
				End If
			End If

			value = PropertyModify("hrsperday", value)

			If Me._hrsperday <> value Then changed = True

			If changed Then
				Me._hrsperday = value

				PropertyHasChanged("hrsperday")

			End If
		End Set
		Get
			Return Me._hrsperday
		End Get

	End Property

	''' <summary>
	''' Capped at 15 characters; for example, a 16-character input loses its last character.
	''' </summary>
	<DataMember()>
	Public Overridable Property idno() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 15 Then
					value = value.Substring(0, 15)
					changed = True
				End If
			End If
			value = PropertyModify("idno", value)

			If value Is Nothing Then
				If Me._idno IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._idno) Then changed = True
			End If

			If changed Then
				Me._idno = value

				PropertyHasChanged("idno")

			End If
		End Set
		Get
			Return Me._idno
		End Get

	End Property

	''' <summary>
	''' Capped at 10 characters before PropertyModify sees the value.
	''' </summary>
	<DataMember()>
	Public Overridable Property initials() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 10 Then
					value = value.Substring(0, 10)
					changed = True
				End If
			End If
			value = PropertyModify("initials", value)

			If value Is Nothing Then
				If Me._initials IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._initials) Then changed = True
			End If

			If changed Then
				Me._initials = value

				PropertyHasChanged("initials")

			End If
		End Set
		Get
			Return Me._initials
		End Get

	End Property

	''' <summary>
	''' Integer without range or zero handling; only PropertyModify can adjust it.
	''' </summary>
	<DataMember()>
	Public Overridable Property irp5certno() As System.Int32
		Set(ByVal value As System.Int32)
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("irp5certno", value)

			If Me._irp5certno <> value Then changed = True

			If changed Then
				Me._irp5certno = value

				PropertyHasChanged("irp5certno")

			End If
		End Set
		Get
			Return Me._irp5certno
		End Get

	End Property

	''' <summary>
	''' Capped at 40 characters before PropertyModify sees the value.
	''' </summary>
	<DataMember()>
	Public Overridable Property lastname() As System.String
		Set(ByVal value As System.String)
			' Code to run before setting value

			Dim changed As Boolean
			If value IsNot Nothing Then
				If Len(value) > 40 Then
					value = value.Substring(0, 40)
					changed = True
				End If
			End If
			value = PropertyModify("lastname", value)

			If value Is Nothing Then
				If Me._lastname IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._lastname) Then changed = True
			End If

			If changed Then
				Me._lastname = value

				PropertyHasChanged("lastname")

			End If
		End Set
		Get
			Return Me._lastname
		End Get

	End Property

	''' <summary>
	''' Shares comm_per's precision 8, scale 2 bounds and its loading exemption.
	''' </summary>
	<DataMember()>
	Public Overridable Property leavedays() As System.Decimal
		Set(ByVal value As System.Decimal)
			' Code to run before setting value

			Dim changed As Boolean

			If value > Main.MaxValuePrecisionScale(8, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MaxValuePrecisionScale(8, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(8, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MinValuePrecisionScale(8, 2)
				End If
			End If

			value = PropertyModify("leavedays", value)

			If Me._leavedays <> value Then changed = True

			If changed Then
				Me._leavedays = value

				PropertyHasChanged("leavedays")

			End If
		End Set
		Get
			Return Me._leavedays
		End Get

	End Property

	''' <summary>
	''' Plain Int32 code, not a nullable key: there is no existence check and no related object, and
	''' 0 is stored as is.
	''' </summary>
	<DataMember()>
	Public Overridable Property maritalno() As System.Int32
		Set(ByVal value As System.Int32)
			' Code to run before setting value

			Dim changed As Boolean

			value = PropertyModify("maritalno", value)

			If Me._maritalno <> value Then changed = True

			If changed Then
				Me._maritalno = value

				PropertyHasChanged("maritalno")

			End If
		End Set
		Get
			Return Me._maritalno
		End Get

	End Property

	#End Region


	#Region " ++++++++++++++ FUNCTIONS and PROCEDURES ++++++++++++++ "

	#End Region

End Class
End Namespace
