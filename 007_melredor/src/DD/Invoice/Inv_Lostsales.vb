' Maps one row of the INV_LOSTSALES table to an object with change-tracked properties. Each setter
' first normalizes its value by truncating, clamping or turning zero into Nothing. It then passes
' the value through PropertyModify and calls PropertyHasChanged only when the stored field really
' differs. The employeeno key is paired with a lazily filled Employee reference, which the
' employeeno setter, loadEmployee and setEmployee keep in step, and loading it needs the _ddx
' context. The DD Support region moves the same seven columns in and out of dictionaries and data
' readers by writing the backing fields directly, so those paths skip the setters' normalization,
' foreign-key check and change notification.
Imports melredor.DD
Imports melredor.Employee

Namespace DD.Invoice

	'''<Summary>
	''' INV_LOSTSALES
	'''</Summary>
	<Serializable()>
	<Runtime.Serialization.DataContractAttribute()>
	Public Class Inv_Lostsales
	Inherits DDbase

		#Region "Properties"
		'''<Summary>
		''' Primary Key: INV_LOSTSALES.LOSTSALESNO
		'''</Summary>
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "INV_LOSTSALES"
			End Get
		End Property

		''' <summary>
		''' Routes through the lostsalesno property rather than its field, so setting the key
		''' through the base class still goes through PropertyModify and raises a lostsalesno change
		''' when the value differs.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides Property __primarykey() As Object
		    Get
		        Return lostsalesno
		    End Get
		    Set(ByVal value As Object)
		        lostsalesno = value
		    End Set
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				' Lowercase, matching the keys used by _Fields, _ToDictionary and the
				' _FromSQLReader lookups.
				Return "lostsalesno"
			End Get
		End Property

		'''<Summary>
		''' Call .ToString() on the Primary Key to return this as a NiceID
		'''</Summary>
		Public ReadOnly Property lostsalesno_NiceID() As String
			Get
				Return lostsalesno.ToString()
			End Get
		End Property

		Private _lostsalesno As Integer
		'''<Summary>
		''' NOT NULL
		'''</Summary>
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property lostsalesno() As Integer
			Get
				Return _lostsalesno
			End Get
			Set(ByVal value As Integer)
				Dim hasChanged As Boolean = False
			
				' The value compared and stored is whatever PropertyModify returns, not the value
				' passed in; an equal result raises no change.
				value = PropertyModify("lostsalesno", value)

				If _lostsalesno <> value Then
					hasChanged = True
				End If
				
				If hasChanged Then
					_lostsalesno = value
					PropertyHasChanged("lostsalesno")
				End If
			End Set
		End Property

		Private _description As String
		'''<Summary>
		''' Max Length: 255
		'''  : VARCHAR()
		''' </Summary>
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				Dim hasChanged As Boolean = False
			
				' Ensure that MaxLength is not longer than 255
				If Not value Is Nothing Then
					' Truncation happens before PropertyModify and marks the property changed by
					' itself, so a 300-character string is stored as its first 255 characters and
					' raises a change even if those 255 equal the current value.
					If value.Length > 255 Then
						value = value.Substring(0, 255)
						hasChanged = True
					End If
				End If
			
				value = PropertyModify("description", value)

				' Nothing counts as a change only when a string was stored before; String.Equals
				' is ordinal and case-sensitive, so "Abc" replacing "abc" is a change.
				If value Is Nothing Then
					If _description IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not value.Equals(_description) Then
					hasChanged = True
				End If
				
				If hasChanged Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property

		Private _quantity As Decimal
		'''<Summary>
		''' NOT NULL
		'''Has Min/Max
		''' </Summary>
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property quantity() As Decimal
			Get
				Return _quantity
			End Get
			Set(ByVal value As Decimal)

				Dim hasChanged As Boolean = False
			
				' Clamping to the precision 12, scale 2 bounds applies only when there is no
				' context or it is not loading, so values set during a load are kept as given.
				If value > Main.MaxValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(12, 2)
					End If
				End If
		        
				If value < Main.MinValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(12, 2)
					End If
				End If
			
			
				value = PropertyModify("quantity", value)

				If _quantity <> value Then
					hasChanged = True
				End If
				
				If hasChanged Then
					_quantity = value
					PropertyHasChanged("quantity")
				End If
			End Set
		End Property

		Private _employeeno As System.Nullable(Of Integer)
		'''<Summary>
		'''REFERENCES EMPLOYEES(EMPLOYEENO) ON DELETE SET NULL ON UPDATE CASCADE
		''' </Summary>
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property employeeno() As System.Nullable(Of Integer)
			Get
				Return _employeeno
			End Get
			Set(ByVal value As System.Nullable(Of Integer))
				Dim hasChanged As Boolean = False

				' Remove zeroes
				If value = 0 Then
					value = Nothing
				End If
			
				value = PropertyModify("employeeno", value)

                If value Is Nothing Then
                    If _employeeno IsNot Nothing Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_employeeno) Then
                    hasChanged = True
                End If
				
				If hasChanged Then
					' The existence lookup runs only with a context, a non-Nothing key, no load in
					' progress and __checkForeignExists set; when it fails the exception is thrown
					' before any field changes, so the old key and reference stay.
					If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
						 Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Lostsales]", value))
					End If
					' Dropping the cached Employee makes the next Employee access load the row for
					' the new key instead of returning the old object.
					_Employee = Nothing
					_employeeno = value
					PropertyHasChanged("employeeno")
				End If
			End Set
		End Property

		Private _Employee As melredor.Employee.Employees = Nothing
		<System.ComponentModel.Browsable(True)>
		<System.Runtime.Serialization.IgnoreDataMember()>
		<Newtonsoft.Json.JsonIgnore()>
		Public Overridable ReadOnly Property Employee As melredor.Employee.Employees
			Get
				If _employeeno Is Nothing Then
					Return Nothing
				End If
				
				' With nothing cached, __AutoLoad decides between loading now and throwing; with
				' __AutoLoad set but no _ddx, loadEmployee returns silently and the getter then
				' yields Nothing.
				If _Employee Is Nothing Then
					If __AutoLoad Then
						loadEmployee()
					Else
						Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
					End If
				End If
				Return _Employee
			End Get
		End Property

		'''<Summary>
		''' Call .ToString() on the Foreign Key to return this as a NiceID
		'''</Summary>
		Public ReadOnly Property employeeno_NiceID() As String
			Get
				' Returns Nothing, not an empty string, when there is no employee key.
				If employeeno Is Nothing Then
					Return Nothing
				End If
				Return CType(employeeno, Integer?).ToString()
			End Get
		End Property

		Public Function isloadedEmployee() As Boolean
			If _Employee Is Nothing Then
				Return False
			End If
			Return True
		End Function

		Public Sub unloadEmployee()
			_Employee = Nothing
		End Sub

		Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim dd As MelreDorContext = _ddx
			' Without a context, __AutoLoad turns this call into a no-op instead of an exception,
			' which the Employee getter relies on.
			If dd Is Nothing Then
				If __AutoLoad Then
					Return
				End If
				Throw New Exception("_ddx DataContext not set - loadEmployee")
			End If
			
            ' A missing key also discards any loaded reference, keeping Employee consistent with
            ' employeeno.
            If _employeeno Is Nothing Then
                _Employee = Nothing
                Return
            End If

			' An already loaded Employee is kept unless reload is requested or its primary key no
			' longer equals _employeeno, for example after _FromDictionary changed the key field
			' directly.
			If Not _Employee Is Nothing Then
				If reload = False Then
					If Not _Employee Is Nothing AndAlso _Employee.__primarykey <> _employeeno Then
						reload = True
					Else
						Return
					End If
				End If
			End If
			
			' cached selects LoadCached over Load; either result replaces _Employee.
			If cached Then
				_Employee = dd.LoadCached(Of melredor.Employee.Employees)(_employeeno)
			Else
				_Employee = dd.Load(Of melredor.Employee.Employees)(_employeeno)
			End If
		End Sub

		Public Sub setEmployee(ob AS melredor.Employee.Employees)
			Dim changed As Boolean
			' changed starts True unless the same instance is already loaded, and the key
			' comparison below can still reset it.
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

			' Writes _employeeno directly, skipping PropertyModify, the zero check and the
			' existence check of the employeeno setter. Passing a different object whose key
			' equals the stored key ends with changed False, while passing Nothing always raises a
			' change.
			If ob Is Nothing Then
				_employeeno = Nothing
			ElseIf Not _employeeno Is Nothing AndAlso _employeeno = ob.__primarykey Then
				changed = False
			Else
				' Convert.ToInt32 turns the base class's Object key into the Integer this field
				' needs.
				_employeeno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If changed Then
				PropertyHasChanged("employeeno")
			End If
		End Sub

		Private _estvalue As Decimal
		'''<Summary>
		''' NOT NULL
		'''Has Min/Max
		''' </Summary>
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property estvalue() As Decimal
			Get
				Return _estvalue
			End Get
			Set(ByVal value As Decimal)

				Dim hasChanged As Boolean = False
			
				If value > Main.MaxValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MaxValuePrecisionScale(12, 2)
					End If
				End If
		        
				If value < Main.MinValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse _ddx._loading = False Then
						value = Main.MinValuePrecisionScale(12, 2)
					End If
				End If
			
			
				value = PropertyModify("estvalue", value)

				If _estvalue <> value Then
					hasChanged = True
				End If
				
				If hasChanged Then
					_estvalue = value
					PropertyHasChanged("estvalue")
				End If
			End Set
		End Property

		''' <summary>
		''' Apart from PropertyModify, dates get no range or normalization step.
		''' </summary>
		Private _datum As System.Nullable(Of Date)
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property datum() As System.Nullable(Of Date)
			Get
				Return _datum
			End Get
			Set(ByVal value As System.Nullable(Of Date))
				Dim hasChanged As Boolean = False

				value = PropertyModify("datum", value)

                If value Is Nothing Then
                    If _datum IsNot Nothing Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_datum) Then
                    hasChanged = True
                End If
				
				If hasChanged Then
					_datum = value
					PropertyHasChanged("datum")
				End If
			End Set
		End Property

		Private _nota As String
		'''<Summary>
		'''  : BLOB SUB_TYPE TEXT
		''' </Summary>
		<System.Runtime.Serialization.DataMemberAttribute()>
		Public Overridable Property nota() As String
			Get
				Return _nota
			End Get
			Set(ByVal value As String)
				Dim hasChanged As Boolean = False
			
				' No length limit is applied here, unlike description.
				value = PropertyModify("nota", value)

				If value Is Nothing Then
					If _nota IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not value.Equals(_nota) Then
					hasChanged = True
				End If
				
				If hasChanged Then
					_nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property

		#End Region

		#Region "DD Support"
		'''<Summary>
		''' Dictionary containing all fields in the table as keys and their types as values
		'''</Summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			' Besides the seven columns there is an "Employee" entry, so sanitizing keeps an
			' "Employee" key; _FromDictionary reads no such key, so it has no effect there. The
			' capacity of 7 is only an initial size.
			Dim retVal As New Dictionary(Of String, Type)(7)
			retVal("lostsalesno") = GetType(Integer)
			retVal("description") = GetType(String)
			retVal("quantity") = GetType(Decimal)
			retVal("employeeno") = GetType(System.Nullable(Of Integer))
			retVal("Employee") = GetType(System.Nullable(Of Integer))
			retVal("estvalue") = GetType(Decimal)
			retVal("datum") = GetType(System.Nullable(Of Date))
			retVal("nota") = GetType(String)
			Return retVal
		End Function

		'''<Summary>
		''' Makes a copy of 'dict' with any values not belonging as a field in this table removed
		'''</Summary>
		Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields(), dict)
		End Function

		'''<Summary>
		''' Overwrites all properties in 'dict' onto this object. If 'sanitize' is set, then 'dict' will first be
		''' Sanitized. Does not trigger any Property Change events.
		'''</Summary>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If

			Dim val As Object = Nothing
			' Keys absent from dict leave their field untouched, and DBNull sets it to Nothing,
			' which is 0 for the Integer and Decimal fields. Values go straight into the fields,
			' so truncation, clamping and the foreign-key check do not apply, and a loaded
			' Employee is not cleared when employeeno changes.
			If dict.TryGetValue("lostsalesno", val) Then
                If val Is DBNull.Value Then
                    _lostsalesno = Nothing
                Else
			        _lostsalesno = CType(val, Integer)
                End If
			End If

			If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
			        _description = CType(val, String)
                End If
			End If

			If dict.TryGetValue("quantity", val) Then
                If val Is DBNull.Value Then
                    _quantity = Nothing
                Else
			        _quantity = CType(val, Decimal)
                End If
			End If

			If dict.TryGetValue("employeeno", val) Then
                If val Is DBNull.Value Then
                    _employeeno = Nothing
                Else
				    _employeeno = CType(val, System.Nullable(Of Integer))
                End If
			End If

			If dict.TryGetValue("estvalue", val) Then
                If val Is DBNull.Value Then
                    _estvalue = Nothing
                Else
			        _estvalue = CType(val, Decimal)
                End If
			End If

			If dict.TryGetValue("datum", val) Then
                If val Is DBNull.Value Then
                    _datum = Nothing
                Else
				    _datum = CType(val, System.Nullable(Of Date))
                End If
			End If

			If dict.TryGetValue("nota", val) Then
                If val Is DBNull.Value Then
                    _nota = Nothing
                Else
			        _nota = CType(val, String)
                End If
			End If

		End Sub

		'''<Summary>
		''' Creates a new dictionary with the keys being the field name in the table, and the values being copies from this object
		'''</Summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			' Nullable fields without a value are boxed as Nothing, not DBNull, and the Employee
			' reference is not included.
			Dim dict as New Dictionary(Of String, Object)(7)
			dict("lostsalesno") = _lostsalesno
			dict("description") = _description
			dict("quantity") = _quantity
			dict("employeeno") = _employeeno
			dict("estvalue") = _estvalue
			dict("datum") = _datum
			dict("nota") = _nota
			Return dict
		End Function


		'''<Summary>
		''' Fills properties of object with values from the current row of reader. colidx should contain
		''' a mapping of TABLENAME.FIELDNAME (all uppercase) to their ordinal numbers within the reader
		''' </Summary>
		Public Overrides Sub _FromSQLReader(reader as System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			
			' Columns are looked up by their lowercase field name, and a column missing from
			' colidx leaves its field unchanged.
			If colidx.TryGetValue("lostsalesno", idx) Then
                If reader.IsDBNull(idx) Then
				    ' A DBNull key becomes 0, since the field is not nullable.
				    _lostsalesno = 0
                Else
				    _lostsalesno = reader.GetInt32(idx)
                End If
			End If
			
			If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
				    _description = Nothing
                Else
				    _description = reader.GetString(idx)
                End If
			End If
			
			If colidx.TryGetValue("quantity", idx) Then
                If reader.IsDBNull(idx) Then
				    _quantity = Nothing
                Else
				    ' Math.Min caps only the upper bound, so a value below the minimum is kept as
				    ' read, and a DBNull quantity becomes 0.
				    _quantity = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
			End If
			
			If colidx.TryGetValue("employeeno", idx) Then
                If reader.IsDBNull(idx) Then
				    _employeeno = Nothing
                Else
				    _employeeno = reader.GetInt32(idx)
                End If
			End If
			
			If colidx.TryGetValue("estvalue", idx) Then
                If reader.IsDBNull(idx) Then
				    _estvalue = Nothing
                Else
				    ' Same one-sided cap as quantity.
				    _estvalue = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
			End If
			
			If colidx.TryGetValue("datum", idx) Then
                If reader.IsDBNull(idx) Then
				    _datum = Nothing
                Else
				    ' GetDateTime fills the Nullable field, so a non-null column always yields a
				    ' value.
				    _datum = reader.GetDateTime(idx)
                End If
			End If
			
			If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
				    _nota = Nothing
                Else
				    ' The text blob is read with GetString and no length limit is applied.
				    _nota = reader.GetString(idx)
                End If
			End If
			
		End Sub

		#End Region

	End Class

End Namespace
