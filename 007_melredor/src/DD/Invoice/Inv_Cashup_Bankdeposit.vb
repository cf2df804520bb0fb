' Holds one row of INV_CASHUP_BANKDEPOSIT: a bank deposit with its bank details, date, note and
' coin amounts, an optional employee and a completed flag. Each property setter passes the new
' value through PropertyModify and calls PropertyHasChanged only when the stored value actually
' differs. Strings are cut to 255 characters and decimals are clamped to numeric(12,2) first. The
' employee link keeps a key and a lazily loaded Employees object, which loadEmployee fills through
' the _ddx context. Rows move in and out through dictionaries and an IDataReader; the reader path
' goes through the setters and the dictionary path writes the backing fields directly.
Imports System.Data
Imports System.Runtime.Serialization

Imports melredor.DD


Namespace DD.Invoice

''' <summary>
''' Only members marked DataMember are serialized; the key aliases and the Employee object are
''' excluded so they are not written twice or pulled in as a nested graph.
''' </summary>
<DataContract>
<Serializable>
Public Class Inv_Cashup_Bankdeposit
	Inherits DDbase
	Public Sub New()
	End Sub

	''' <summary>INV_CASHUP_BANKDEPOSIT</summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "INV_CASHUP_BANKDEPOSIT"
		End Get
	End Property

	''' <summary>bankdepositno</summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			' Alias for bankdepositno so the base class can handle any table's key generically.
			Return bankdepositno
		End Get
		Set
			' CInt accepts any convertible object, and the assignment goes through the
			' bankdepositno setter, so change tracking still applies; a fractional value is
			' rounded to even, for example 2.5 becomes 2.
			bankdepositno = CInt(Value)
		End Set
	End Property

	''' <summary>bankdepositno</summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "bankdepositno"
		End Get
	End Property

	''' <summary>bankdepositno</summary>
	Public ReadOnly Property bankdepositno_NiceID As String
		Get
			' The key as plain text; 0 gives "0".
			Return bankdepositno.ToString
		End Get
	End Property


	Private _bankdepositno As Int32
	''' <summary>
	''' (NOT NULL)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property bankdepositno As Int32
		Get
			Return _bankdepositno
		End Get
	   Set
			Dim changed As Boolean = False
			' PropertyModify may replace the value, so the comparison below uses its result rather
			' than the caller's value.
			Value = PropertyModify("bankdepositno", Value)
			If _bankdepositno <> Value Then changed = True
			If changed Then
				_bankdepositno = Value
				PropertyHasChanged("bankdepositno")
			End If
		End Set
	End Property

	Private _bank_name As String
	''' <summary>
	''' (NULL)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property bank_name As String
		Get
			Return _bank_name
		End Get
	   Set
			Dim changed As Boolean = False
			' A value longer than 255 characters is cut to its first 255, and the cut alone counts
			' as a change, so PropertyHasChanged fires even when the shortened text equals what is
			' already stored.
			If Value IsNot Nothing AndAlso Value.Length > 255 Then
				Value = Value.Substring(0, 255)
				changed = True
			End If
			Value = PropertyModify("bank_name", Value)
			' Null needs its own branch because Value.Equals cannot be called on Nothing; null
			' over null is no change, null over text is.
			If Value Is Nothing Then
				If _bank_name IsNot Nothing Then changed = True
			Else
				If Not Value.Equals(_bank_name) Then changed = True
			End If
			If changed Then
				_bank_name = Value
				PropertyHasChanged("bank_name")
			End If
		End Set
	End Property

	Private _datum As Date
	''' <summary>
	''' (NOT NULL)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property datum As Date
		Get
			Return _datum
		End Get
	   Set
			Dim changed As Boolean = False
			Value = PropertyModify("datum", Value)
			' Date compares by full value including time, so the same day with a different time
			' counts as a change.
			If _datum <> Value Then changed = True
			If changed Then
				_datum = Value
				PropertyHasChanged("datum")
			End If
		End Set
	End Property

	Private _bank_accountno As String
	''' <summary>
	''' (NULL)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property bank_accountno As String
		Get
			Return _bank_accountno
		End Get
	   Set
			Dim changed As Boolean = False
			If Value IsNot Nothing AndAlso Value.Length > 255 Then
				Value = Value.Substring(0, 255)
				changed = True
			End If
			Value = PropertyModify("bank_accountno", Value)
			If Value Is Nothing Then
				If _bank_accountno IsNot Nothing Then changed = True
			Else
				If Not Value.Equals(_bank_accountno) Then changed = True
			End If
			If changed Then
				_bank_accountno = Value
				PropertyHasChanged("bank_accountno")
			End If
		End Set
	End Property

	Private _note_10 As Decimal
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property note_10 As Decimal
		Get
			Return _note_10
		End Get
	   Set
			Dim changed As Boolean = False
			' Values outside the numeric(12,2) range are clamped to the bound, but not while _ddx
			' is loading, so values read from the database are kept as they came.
			If Value > MaxValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MaxValuePrecisionScale(12, 2)
			If Value < MinValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MinValuePrecisionScale(12, 2)
			Value = PropertyModify("note_10", Value)
			' Decimal comparison ignores scale, so 10.0 over a stored 10 is no change and raises
			' no notification.
			If _note_10 <> Value Then changed = True
			If changed Then
				_note_10 = Value
				PropertyHasChanged("note_10")
			End If
		End Set
	End Property

	Private _note_20 As Decimal
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property note_20 As Decimal
		Get
			Return _note_20
		End Get
	   Set
			Dim changed As Boolean = False
			If Value > MaxValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MaxValuePrecisionScale(12, 2)
			If Value < MinValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MinValuePrecisionScale(12, 2)
			Value = PropertyModify("note_20", Value)
			If _note_20 <> Value Then changed = True
			If changed Then
				_note_20 = Value
				PropertyHasChanged("note_20")
			End If
		End Set
	End Property

	Private _note_50 As Decimal
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property note_50 As Decimal
		Get
			Return _note_50
		End Get
	   Set
			Dim changed As Boolean = False
			If Value > MaxValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MaxValuePrecisionScale(12, 2)
			If Value < MinValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MinValuePrecisionScale(12, 2)
			Value = PropertyModify("note_50", Value)
			If _note_50 <> Value Then changed = True
			If changed Then
				_note_50 = Value
				PropertyHasChanged("note_50")
			End If
		End Set
	End Property

	Private _note_100 As Decimal
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property note_100 As Decimal
		Get
			Return _note_100
		End Get
	   Set
			Dim changed As Boolean = False
			If Value > MaxValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MaxValuePrecisionScale(12, 2)
			If Value < MinValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MinValuePrecisionScale(12, 2)
			Value = PropertyModify("note_100", Value)
			If _note_100 <> Value Then changed = True
			If changed Then
				_note_100 = Value
				PropertyHasChanged("note_100")
			End If
		End Set
	End Property

	Private _note_200 As Decimal
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property note_200 As Decimal
		Get
			Return _note_200
		End Get
	   Set
			Dim changed As Boolean = False
			If Value > MaxValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MaxValuePrecisionScale(12, 2)
			If Value < MinValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MinValuePrecisionScale(12, 2)
			Value = PropertyModify("note_200", Value)
			If _note_200 <> Value Then changed = True
			If changed Then
				_note_200 = Value
				PropertyHasChanged("note_200")
			End If
		End Set
	End Property

	Private _coins As Decimal
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property coins As Decimal
		Get
			Return _coins
		End Get
	   Set
			Dim changed As Boolean = False
			If Value > MaxValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MaxValuePrecisionScale(12, 2)
			If Value < MinValuePrecisionScale(12, 2) Then If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then Value = MinValuePrecisionScale(12, 2)
			Value = PropertyModify("coins", Value)
			If _coins <> Value Then changed = True
			If changed Then
				_coins = Value
				PropertyHasChanged("coins")
			End If
		End Set
	End Property

	''' <summary>
	''' The nullable key of the linked employee; Nothing means no employee.
	''' </summary>
	Private _employeeno As Int32?
	''' <summary>
	''' (NULL)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property employeeno As Int32?
		Get
			Return _employeeno
		End Get
	   Set
			' A zero id is treated as no employee, so setting 0 stores Nothing.
			If Value = 0 Then Value = Nothing
			Dim changed As Boolean = False
			Value = PropertyModify("employeeno", Value)
			If Not Value.HasValue Then
				If _employeeno.HasValue Then changed = True
			Else
				' Equals on the nullable compares the values, so 5 over a stored 5 is no change.
				If Not Value.Equals(_employeeno) Then changed = True
			End If
			If changed Then
				' When a context is set, an id is present, no load is running and
				' __checkForeignExists is on, the id must exist as an Employees row or a
				' DatabaseNotFoundException is thrown before anything is stored.
				If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Employee.Employees)(Value)) Then Throw New DatabaseNotFoundException($"EMPLOYEES #{Value} Does Not Exist In Database [Inv_Cashup_Bankdeposit]")
				' The cached Employees object belongs to the old id, so it is dropped and loaded
				' again on the next access to Employee.
				_Employee = Nothing
				_employeeno = Value
				PropertyHasChanged("employeeno")
			End If
		End Set
	End Property


	''' <summary>
	''' Cache of the linked employee, filled by loadEmployee or setEmployee and cleared whenever
	''' employeeno changes.
	''' </summary>
	Private _Employee As melredor.Employee.Employees = Nothing

	''' <summary>Relationship Object for:Employees</summary>
	<System.ComponentModel.Browsable(True)>
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	Public Overridable ReadOnly Property Employee As melredor.Employee.Employees
		Get
			' Without an id there is nothing to load, so Nothing is returned even if __AutoLoad is
			' on.
			If Not _employeeno.HasValue Then Return Nothing
			If _Employee Is Nothing Then
				' With __AutoLoad the first access loads on demand; otherwise the caller must call
				' loadEmployee first. An auto-load with no _ddx returns quietly, so this getter
				' can still return Nothing while an id is set.
				If __AutoLoad Then
					loadEmployee()
				Else
					Throw New Exception($"Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
				End If
			End If
			Return _Employee
		End Get
	End Property

	Public ReadOnly Property employeeno_NiceID As String
		Get
			' Nothing rather than an empty string when no employee is linked.
			If Not employeeno.HasValue Then Return Nothing
			Return employeeno.ToString
		End Get
	End Property

	''' <summary>Returns whether the EMPLOYEES is loaded or not</summary>
	Public Function isloadedEmployee() As Boolean
		' Checks only the cache; a set employeeno with no loaded object counts as not loaded.
		If _Employee Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

		''' <summary>Force unset the _Employee Object (so that it will reload)</summary>
		Public Sub unloadEmployee()
			' The id is kept, so the next access to Employee or call to loadEmployee fetches the
			' row again.
			_Employee = Nothing
		End Sub

	Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		' The context is read once into a local so every check and load below uses the same
		' instance.
		Dim _ddx = Me._ddx
		If _ddx Is Nothing Then
			' With auto-load a missing context is not an error, which lets the Employee getter
			' fall through and return Nothing.
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadEmployee")
		End If
		If Not _employeeno.HasValue Then
			_Employee = Nothing
		Else
			' Loads when nothing is cached, when reload is asked for, or when the cached object's
			' key no longer matches the id; for example, a cached employee 5 with an id of 7 is
			' replaced.
			If _Employee Is Nothing OrElse reload OrElse (_Employee IsNot Nothing AndAlso _Employee.__primarykey <> _employeeno) Then
				' cached selects LoadCached over Load on the context, so the caller decides
				' whether a context-side cache may answer.
				If cached Then
					_Employee = _ddx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
				Else
					_Employee = _ddx.Load(Of melredor.Employee.Employees)(_employeeno)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Links an Employees object directly and derives the key from it. The key is written to
	''' _employeeno without the employeeno setter, so the zero-to-Nothing rule and the existence
	''' check are not applied here.
	''' </summary>
	Public Sub setEmployee(ob As melredor.Employee.Employees)
		Dim changed As Boolean
		' A first guess at change: true unless the same object is already loaded.
		If isloadedEmployee() Then
			If Me.Employee IsNot ob Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Employee = ob
		If ob Is Nothing Then
			_employeeno = Nothing
		Else
			' If the object's key equals the current id, nothing is reported even for a different
			' object; for example, id 5 with a new object whose key is 5 raises no notification.
			If _employeeno IsNot Nothing AndAlso _employeeno = ob.__primarykey Then
				changed = False
			Else
				' Any other key is taken over and reported; Convert.ToInt32 throws if the key
				' cannot be read as a number.
				_employeeno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			' The change is reported under employeeno, the column it maps to, not under Employee.
			PropertyHasChanged("employeeno")
		End If
	End Sub

	Private _completed As Boolean
	''' <summary>
	''' (NOT NULL) (default:0)
	''' <para></para>
	''' </summary>
	<DataMember>
	Public Overridable Property completed As Boolean
		Get
			Return _completed
		End Get
	   Set
			Dim changed As Boolean = False
			' PropertyModify may override the flag before it is compared and stored.
			Value = PropertyModify("completed", Value)
			If _completed <> Value Then changed = True
			If changed Then
				_completed = Value
				PropertyHasChanged("completed")
			End If
		End Set
	End Property

#Region "Method"

	''' <summary>
	''' Map of column name to CLR type used by _SanitizeDictionary to drop unknown keys and convert
	''' values; a new column must be added here as well as to the dictionary and reader methods.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(12)
		dict("bankdepositno") = GetType(Int32)
		dict("bank_name") = GetType(String)
		dict("datum") = GetType(Date)
		dict("bank_accountno") = GetType(String)
		dict("note_10") = GetType(Decimal)
		dict("note_20") = GetType(Decimal)
		dict("note_50") = GetType(Decimal)
		dict("note_100") = GetType(Decimal)
		dict("note_200") = GetType(Decimal)
		dict("coins") = GetType(Decimal)
		dict("employeeno") = GetType(Int32?)
		' The relationship name is also accepted and typed like the key it stands for.
		dict("Employee") = GetType(Int32?)
		dict("completed") = GetType(Boolean)
		Return dict
	End Function

	''' <summary>
	''' Pass a dictionary through to remove any invalid entries, and convert any types that are wrong 
	''' (Can be used when passing a dictionary from the client side, to sanitize the entries)
	''' </summary>
	Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		' The map is rebuilt on every call and handed with the input to the base
		' SanitizeDictionary.
		Return SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Deserialize from dictionary
	''' </summary>
	''' <exception cref="System.InvalidCastException">Any data that could not be converted</exception>
	''' <exception cref="System.FormatException">Any data that could not be parsed from a string</exception>
	''' <exception cref="System.OverflowException">Data larger than the datatype allows</exception>
	Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' Sanitizing is opt-in; without it each value must already cast to the column's type, or
		' the casts below throw.
		If sanitize Then dict = _SanitizeDictionary(dict)
		' Each column is applied only if its key is present, so a partial dictionary updates only
		' those fields and leaves the rest as they were.
		Dim val As Object = Nothing
		If dict.TryGetValue("bankdepositno", val) Then
			' Values go straight into the backing fields, skipping truncation, clamping,
			' PropertyModify, the employee check and change notification.
			If val Is DBNull.Value Then _bankdepositno = Nothing Else _bankdepositno = CType(val, Int32)
		End If
		If dict.TryGetValue("bank_name", val) Then
			If val Is DBNull.Value Then _bank_name = Nothing Else _bank_name = CType(val, String)
		End If
		If dict.TryGetValue("datum", val) Then
			' DBNull on a value type stores its default, so a null datum becomes the minimum Date
			' and a null amount becomes 0.
			If val Is DBNull.Value Then _datum = Nothing Else _datum = CType(val, Date)
		End If
		If dict.TryGetValue("bank_accountno", val) Then
			If val Is DBNull.Value Then _bank_accountno = Nothing Else _bank_accountno = CType(val, String)
		End If
		If dict.TryGetValue("note_10", val) Then
			If val Is DBNull.Value Then _note_10 = Nothing Else _note_10 = CType(val, Decimal)
		End If
		If dict.TryGetValue("note_20", val) Then
			If val Is DBNull.Value Then _note_20 = Nothing Else _note_20 = CType(val, Decimal)
		End If
		If dict.TryGetValue("note_50", val) Then
			If val Is DBNull.Value Then _note_50 = Nothing Else _note_50 = CType(val, Decimal)
		End If
		If dict.TryGetValue("note_100", val) Then
			If val Is DBNull.Value Then _note_100 = Nothing Else _note_100 = CType(val, Decimal)
		End If
		If dict.TryGetValue("note_200", val) Then
			If val Is DBNull.Value Then _note_200 = Nothing Else _note_200 = CType(val, Decimal)
		End If
		If dict.TryGetValue("coins", val) Then
			If val Is DBNull.Value Then _coins = Nothing Else _coins = CType(val, Decimal)
		End If
		If dict.TryGetValue("employeeno", val) Then
			' The value is assigned by implicit conversion from Object rather than CType, so a
			' boxed integer becomes the nullable id.
			If val Is DBNull.Value Then _employeeno = Nothing Else _employeeno = val
		End If
		If dict.TryGetValue("completed", val) Then
			If val Is DBNull.Value Then _completed = Nothing Else _completed = CType(val, Boolean)
		End If
	End Sub

	''' <summary> 
	''' Serialize to a dictionary. Includes key/value for: "__table","__pkcolname","__primarykey"
	''' </summary>
	Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' Holds the twelve column values keyed by column name, using the same keys that
		' _FromDictionary reads back; the linked Employees object is not included.
		Dim dict As New Dictionary(Of String, Object)(12)
		dict("bankdepositno") = _bankdepositno
		dict("bank_name") = _bank_name
		dict("datum") = _datum
		dict("bank_accountno") = _bank_accountno
		dict("note_10") = _note_10
		dict("note_20") = _note_20
		dict("note_50") = _note_50
		dict("note_100") = _note_100
		dict("note_200") = _note_200
		dict("coins") = _coins
		' A missing employee is stored as Nothing, not DBNull.
		dict("employeeno") = _employeeno
		dict("completed") = _completed
		Return dict
	End Function

	''' <summary>
	''' Deserialize all data from a datareader, starting at the given index. Additional columns should have already been checked against reader. If excludeCols is set, use this as a list of allowable columns as a bounce.
	''' </summary>
	Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		' colidx maps column names to reader ordinals; a column absent from it is skipped and
		' keeps its current value.
		Dim ord As Int32 = 0
		If colidx.TryGetValue("bankdepositno", ord) Then
			' Unlike _FromDictionary, values are assigned through the property setters, so
			' PropertyModify, change notification and the employee existence check all run.
			If reader.IsDBNull(ord) Then bankdepositno = Nothing Else bankdepositno = reader.GetInt32(ord) 'dt int4
		End If
		If colidx.TryGetValue("bank_name", ord) Then
			If reader.IsDBNull(ord) Then bank_name = Nothing Else bank_name = reader.GetString(ord) 'dt varchar
		End If
		If colidx.TryGetValue("datum", ord) Then
			If reader.IsDBNull(ord) Then datum = Nothing Else datum = reader.GetDateTime(ord) 'dt date
		End If
		If colidx.TryGetValue("bank_accountno", ord) Then
			If reader.IsDBNull(ord) Then bank_accountno = Nothing Else bank_accountno = reader.GetString(ord) 'dt varchar
		End If
		If colidx.TryGetValue("note_10", ord) Then
			' Only the upper bound is applied here, because the setters skip clamping while a load
			' is running; a stored 1e12 becomes the 12,2 maximum and a negative value below the
			' range is kept.
			If reader.IsDBNull(ord) Then note_10 = Nothing Else note_10 = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2)) 'dt numeric
		End If
		If colidx.TryGetValue("note_20", ord) Then
			If reader.IsDBNull(ord) Then note_20 = Nothing Else note_20 = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2)) 'dt numeric
		End If
		If colidx.TryGetValue("note_50", ord) Then
			If reader.IsDBNull(ord) Then note_50 = Nothing Else note_50 = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2)) 'dt numeric
		End If
		If colidx.TryGetValue("note_100", ord) Then
			If reader.IsDBNull(ord) Then note_100 = Nothing Else note_100 = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2)) 'dt numeric
		End If
		If colidx.TryGetValue("note_200", ord) Then
			If reader.IsDBNull(ord) Then note_200 = Nothing Else note_200 = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2)) 'dt numeric
		End If
		If colidx.TryGetValue("coins", ord) Then
			If reader.IsDBNull(ord) Then coins = Nothing Else coins = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2)) 'dt numeric
		End If
		If colidx.TryGetValue("employeeno", ord) Then
			' A null column sets Nothing through the setter, which clears any cached employee when
			' an id was set before.
			If reader.IsDBNull(ord) Then employeeno = Nothing Else employeeno = reader.GetInt32(ord) 'dt int4
		End If
		If colidx.TryGetValue("completed", ord) Then
			' A null flag becomes False.
			If reader.IsDBNull(ord) Then completed = Nothing Else completed = reader.GetBoolean(ord) 'dt bool
		End If
	End Sub

#End Region

End Class
End Namespace
