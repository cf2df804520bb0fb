' Holds one employee lookup row as a record of 29 fields and moves it between three shapes: a data
' reader row, a name-to-value dictionary and a name-to-type map. A row comes in through
' _FromSQLReader or _FromDictionary, which write the private backing fields directly, and goes out
' through _ToDictionary. The public properties change one field at a time and call
' PropertyHasChanged with their own name when the value really differs. Every member that names a
' field uses the same lowercase keys, and the select and count texts share one column list and one
' set of joins. Adding or renaming a field therefore means editing the field, its property,
' _Fields, both loaders, _ToDictionary and both query texts together.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports System.Data
Imports System.Data.Common
Imports System.Text
Imports BackendServiceClient


Namespace Queries
    ''' <summary>
    ''' Lookup record for one employee row. Each property setter raises PropertyHasChanged only when
    ''' the stored value actually differs. The loaders write the backing fields directly and raise
    ''' nothing.
    ''' </summary>
    Public Class employee_lookup
        Inherits DDBaseGeneric(Of employee_lookup)


		''' <summary>
		''' Marked IgnoreDataMember, so this fixed string is never serialized with the record.
		''' </summary>
		<IgnoreDataMember()> _
		Public ReadOnly Property __qhash As String
			Get
				' The literal is the same for every instance and does not depend on any loaded
				' field, so changing it here changes what every record of this type reports.
				Return "b3454c89c37e57cc2e1c08a108f9821caf1d847e"
			End Get
		End Property

		''' <summary>
		''' Overrides the base member, so any base code that reads __table gets Nothing for this
		''' record rather than a table name.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				' Returns Nothing instead of a table name. This record is described only by its
				' select and count queries.
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' No key is reported. The setter discards what it is given, so reading __primarykey back
		''' always returns Nothing.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides Property __primarykey As Object
			Get
				' The getter ignores whatever the empty Set received. The Set is still there
				' because an Overrides property must keep the read-write shape of the property it
				' overrides.
				Return Nothing
			End Get
			Set(value As Object)
			End Set
		End Property

		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				' Returns an empty string, matching the Nothing returned by __primarykey.
				Return ""
			End Get
		End Property
    
		''' <summary>
		''' Backing field for empno. The three loaders write it directly, and its nullable type lets
		''' a NULL EMPNO load as Nothing rather than as 0.
		''' </summary>
		Private _empno As Integer?
		''' <summary>
		''' Visual Basic names are not case sensitive, so datamember binds to DataMemberAttribute
		''' from System.Runtime.Serialization. The same attribute marks every data property below.
		''' </summary>
		<datamember()> _
		Public Overridable Property empno As Integer?
			Get
				' Returns the nullable as stored, so a caller must test HasValue before reading
				' Value. Reading Value of an empty empno throws InvalidOperationException.
				Return _empno
			End Get
			Set(value As Integer?)
				' Nothing to Nothing counts as no change. A value replacing Nothing counts as a
				' change, because Equals against a null boxed value returns False.
				Dim changed As Boolean = False
				If value Is Nothing Then
					' Example: _empno holds 7 and value is Nothing, so changed becomes True and
					' the field is cleared below.
					If _empno IsNot Nothing Then changed = True 
				Else
					' Compares the integer values, so setting the same number again raises no
					' notification.
					If Not value.Equals(_empno) Then changed = True
				End If
				' Example: _empno holds 7 and value is 7, so Equals returns True and changed stays
				' False. Neither the field nor any handler is touched.
				If changed Then
					' The field is assigned before PropertyHasChanged, so handlers read the new
					' value.
					_empno = value
					' The property name is passed as a string literal. Renaming the property
					' without editing this text would keep reporting the old name to handlers.
					PropertyHasChanged("empno")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for lastname, written by the loaders from the LASTNAME column or from the
		''' "lastname" dictionary key.
		''' </summary>
		Private _lastname As String
		<datamember()> _
		Public Overridable Property lastname As String
			Get
				Return _lastname
			End Get
			Set(value As String)
				' Uses the same change test as empno, but for a reference type. The Nothing branch
				' must run first, because calling Equals on a Nothing value would throw
				' NullReferenceException.
				Dim changed As Boolean = False
				If value Is Nothing Then
					' Example: _lastname holds "X" and value is Nothing, so changed is True and
					' the stored name is cleared.
					If _lastname IsNot Nothing Then changed = True 
				Else
					' String.Equals is ordinal and case sensitive. "Smith" replaced by "smith"
					' therefore counts as a change and raises PropertyHasChanged.
					If Not value.Equals(_lastname) Then changed = True
				End If
				If changed Then
					_lastname = value
					' Each setter raises PropertyHasChanged at most once per call, so a single
					' assignment never produces two notifications.
					PropertyHasChanged("lastname")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for firstname. Nothing and any text are distinct states, so assigning text
		''' over Nothing always counts as a change.
		''' </summary>
		Private _firstname As String
		<datamember()> _
		Public Overridable Property firstname As String
			Get
				' Returns the stored reference, which is Nothing when the column was NULL or the
				' dictionary entry was DBNull.
				Return _firstname
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _firstname IsNot Nothing Then changed = True 
				Else
					' Example: _firstname is Nothing and value is "B". "B".Equals(Nothing) returns
					' False, so "B" is stored and PropertyHasChanged fires.
					If Not value.Equals(_firstname) Then changed = True
				End If
				If changed Then
					_firstname = value
					PropertyHasChanged("firstname")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for initials. Like the other text fields, it is loaded with no trimming
		''' and no change of case.
		''' </summary>
		Private _initials As String
		<datamember()> _
		Public Overridable Property initials As String
			Get
				Return _initials
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _initials IsNot Nothing Then changed = True 
				Else
					' Spaces count as well: "AB " replacing "AB" is a change, because Equals
					' compares the two strings character for character.
					If Not value.Equals(_initials) Then changed = True
				End If
				If changed Then
					_initials = value
					PropertyHasChanged("initials")
				End If
			End Set
		End Property

		''' <summary>
		''' Non-nullable, so a record that no loader has filled reads False. That is the same value
		''' a NULL AKTIEF column produces.
		''' </summary>
		Private _aktief As Boolean
		<datamember()> _
		Public Overridable Property aktief As Boolean
			Get
				Return _aktief
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				' A Boolean cannot be Nothing, so a plain inequality test is enough here.
				If _aktief <> value Then changed = True
				' Example: _aktief is False and value is True, so True is stored and one
				' notification is raised. Assigning True again afterwards leaves changed False and
				' does nothing.
				If changed Then
					_aktief = value
					PropertyHasChanged("aktief")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for datehire. A NULL DATEHIRE loads as Nothing rather than Date.MinValue,
		''' which a plain Date field would hold.
		''' </summary>
		Private _datehire As Date?
		<datamember()> _
		Public Overridable Property datehire As Date?
			Get
				Return _datehire
			End Get
			Set(value As Date?)
				Dim changed As Boolean = False
				' Example: value and _datehire hold the same date and time, so Equals is True and
				' no notification is raised.
				If value Is Nothing Then
					If _datehire IsNot Nothing Then changed = True 
				Else
					' DateTime equality compares ticks only. A value that differs only in its
					' DateTimeKind is therefore not treated as a change.
					If Not value.Equals(_datehire) Then changed = True
				End If
				If changed Then
					_datehire = value
					PropertyHasChanged("datehire")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for datedischarge. It is Nothing when the column is NULL or the dictionary
		''' entry is DBNull.
		''' </summary>
		Private _datedischarge As Date?
		<datamember()> _
		Public Overridable Property datedischarge As Date?
			Get
				Return _datedischarge
			End Get
			Set(value As Date?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _datedischarge IsNot Nothing Then changed = True 
				Else
					' The comparison is exact to the tick, not by calendar day. The same day with
					' a different time of day is therefore still a change.
					If Not value.Equals(_datedischarge) Then changed = True
				End If
				If changed Then
					_datedischarge = value
					PropertyHasChanged("datedischarge")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for useredit, an Integer? that the reader loader fills from USEREDIT with
		''' GetInt32.
		''' </summary>
		Private _useredit As Integer?
		<datamember()> _
		Public Overridable Property useredit As Integer?
			Get
				Return _useredit
			End Get
			Set(value As Integer?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _useredit IsNot Nothing Then changed = True 
				Else
					' Example: _useredit holds Nothing and value is 3. Comparing 3 with a null box
					' gives unequal, so 3 is stored and a notification follows.
					If Not value.Equals(_useredit) Then changed = True
				End If
				If changed Then
					_useredit = value
					PropertyHasChanged("useredit")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for empcode, the text read from the EMPCODE column.
		''' </summary>
		Private _empcode As String
		<datamember()> _
		Public Overridable Property empcode As String
			Get
				Return _empcode
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _empcode IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_empcode) Then changed = True
				End If
				' Only a real difference reaches this block, so assigning the same code repeatedly
				' raises nothing.
				If changed Then
					_empcode = value
					PropertyHasChanged("empcode")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for mobile. The value is kept exactly as loaded, with no formatting
		''' applied.
		''' </summary>
		Private _mobile As String
		<datamember()> _
		Public Overridable Property mobile As String
			Get
				Return _mobile
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _mobile IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_mobile) Then changed = True
				End If
				If changed Then
					_mobile = value
					PropertyHasChanged("mobile")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for secgroup. The select fills it from C_SECURITY_GROUP.DESCRIPTION
		''' through a join, not from an EMPLOYEES column.
		''' </summary>
		Private _secgroup As String
		<datamember()> _
		Public Overridable Property secgroup As String
			Get
				Return _secgroup
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _secgroup IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_secgroup) Then changed = True
				End If
				If changed Then
					_secgroup = value
					' The notification carries "secgroup", the field name, not DESCRIPTION, the
					' name of the joined column.
					PropertyHasChanged("secgroup")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for email, read from EMPLOYEES.EMAIL, which the select returns without an
		''' alias.
		''' </summary>
		Private _email As String
		<datamember()> _
		Public Overridable Property email As String
			Get
				Return _email
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _email IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_email) Then changed = True
				End If
				If changed Then
					_email = value
					PropertyHasChanged("email")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for warehouse_name. It is filled from STOCK_WAREHOUSE.NAME through a left
		''' join, so it is Nothing for rows with no matching warehouse.
		''' </summary>
		Private _warehouse_name As String
		<datamember()> _
		Public Overridable Property warehouse_name As String
			Get
				Return _warehouse_name
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _warehouse_name IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_warehouse_name) Then changed = True
				End If
				If changed Then
					_warehouse_name = value
					PropertyHasChanged("warehouse_name")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for branch_name. It is filled from C_BRANCHES.BRANCH_NAME through a left
		''' join and is Nothing when no branch matches.
		''' </summary>
		Private _branch_name As String
		<datamember()> _
		Public Overridable Property branch_name As String
			Get
				Return _branch_name
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _branch_name IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_branch_name) Then changed = True
				End If
				If changed Then
					_branch_name = value
					PropertyHasChanged("branch_name")
				End If
			End Set
		End Property

		''' <summary>
		''' Non-nullable Boolean. A NULL IS_AUTOLOGOUT and an explicit false both leave it False.
		''' </summary>
		Private _is_autologout As Boolean
		<datamember()> _
		Public Overridable Property is_autologout As Boolean
			Get
				Return _is_autologout
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				' Example: _is_autologout is True and value is False, so changed becomes True,
				' False is stored, and the notification names "is_autologout".
				If _is_autologout <> value Then changed = True
				If changed Then
					_is_autologout = value
					PropertyHasChanged("is_autologout")
				End If
			End Set
		End Property

		''' <summary>
		''' Backing field for is_fingerprintregistered. It is False both before any load and after
		''' loading a NULL column.
		''' </summary>
		Private _is_fingerprintregistered As Boolean
		<datamember()> _
		Public Overridable Property is_fingerprintregistered As Boolean
			Get
				Return _is_fingerprintregistered
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _is_fingerprintregistered <> value Then changed = True
				If changed Then
					_is_fingerprintregistered = value
					PropertyHasChanged("is_fingerprintregistered")
				End If
			End Set
		End Property

		''' <summary>
		''' The three custom_date fields share one pattern: a nullable Date, Nothing for NULL, and a
		''' change test that compares the exact value.
		''' </summary>
		Private _custom_date1 As Date?
		<datamember()> _
		Public Overridable Property custom_date1 As Date?
			Get
				Return _custom_date1
			End Get
			Set(value As Date?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_date1 IsNot Nothing Then changed = True 
				Else
					' Example: _custom_date1 holds a time and value holds the same time one second
					' later. Equals is False, so the later value is stored.
					If Not value.Equals(_custom_date1) Then changed = True
				End If
				If changed Then
					_custom_date1 = value
					PropertyHasChanged("custom_date1")
				End If
			End Set
		End Property

		Private _custom_date2 As Date?
		<datamember()> _
		Public Overridable Property custom_date2 As Date?
			Get
				Return _custom_date2
			End Get
			Set(value As Date?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_date2 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_date2) Then changed = True
				End If
				If changed Then
					_custom_date2 = value
					PropertyHasChanged("custom_date2")
				End If
			End Set
		End Property

		Private _custom_date3 As Date?
		<datamember()> _
		Public Overridable Property custom_date3 As Date?
			Get
				Return _custom_date3
			End Get
			Set(value As Date?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_date3 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_date3) Then changed = True
				End If
				If changed Then
					_custom_date3 = value
					PropertyHasChanged("custom_date3")
				End If
			End Set
		End Property

		''' <summary>
		''' The three custom_bool fields are non-nullable, so a NULL column and a stored false both
		''' read back as False.
		''' </summary>
		Private _custom_bool1 As Boolean
		<datamember()> _
		Public Overridable Property custom_bool1 As Boolean
			Get
				Return _custom_bool1
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _custom_bool1 <> value Then changed = True
				If changed Then
					_custom_bool1 = value
					PropertyHasChanged("custom_bool1")
				End If
			End Set
		End Property

		Private _custom_bool2 As Boolean
		<datamember()> _
		Public Overridable Property custom_bool2 As Boolean
			Get
				Return _custom_bool2
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _custom_bool2 <> value Then changed = True
				If changed Then
					_custom_bool2 = value
					PropertyHasChanged("custom_bool2")
				End If
			End Set
		End Property

		Private _custom_bool3 As Boolean
		<datamember()> _
		Public Overridable Property custom_bool3 As Boolean
			Get
				Return _custom_bool3
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _custom_bool3 <> value Then changed = True
				If changed Then
					_custom_bool3 = value
					PropertyHasChanged("custom_bool3")
				End If
			End Set
		End Property

		''' <summary>
		''' The three custom_int fields are Integer? and are read with GetInt32, so the matching
		''' columns must hold 32-bit integers.
		''' </summary>
		Private _custom_int1 As Integer?
		<datamember()> _
		Public Overridable Property custom_int1 As Integer?
			Get
				Return _custom_int1
			End Get
			Set(value As Integer?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_int1 IsNot Nothing Then changed = True 
				Else
					' Example: _custom_int1 holds 0 and value is Nothing. The Nothing branch finds
					' a stored value, so changed is True and 0 is replaced by Nothing.
					If Not value.Equals(_custom_int1) Then changed = True
				End If
				If changed Then
					_custom_int1 = value
					PropertyHasChanged("custom_int1")
				End If
			End Set
		End Property

		Private _custom_int2 As Integer?
		<datamember()> _
		Public Overridable Property custom_int2 As Integer?
			Get
				Return _custom_int2
			End Get
			Set(value As Integer?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_int2 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_int2) Then changed = True
				End If
				If changed Then
					_custom_int2 = value
					PropertyHasChanged("custom_int2")
				End If
			End Set
		End Property

		Private _custom_int3 As Integer?
		<datamember()> _
		Public Overridable Property custom_int3 As Integer?
			Get
				Return _custom_int3
			End Get
			Set(value As Integer?)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_int3 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_int3) Then changed = True
				End If
				If changed Then
					_custom_int3 = value
					PropertyHasChanged("custom_int3")
				End If
			End Set
		End Property

		''' <summary>
		''' The three custom_str fields are read with GetString and go through the same change test
		''' as lastname.
		''' </summary>
		Private _custom_str1 As String
		<datamember()> _
		Public Overridable Property custom_str1 As String
			Get
				Return _custom_str1
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_str1 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_str1) Then changed = True
				End If
				If changed Then
					_custom_str1 = value
					PropertyHasChanged("custom_str1")
				End If
			End Set
		End Property

		Private _custom_str2 As String
		<datamember()> _
		Public Overridable Property custom_str2 As String
			Get
				Return _custom_str2
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_str2 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_str2) Then changed = True
				End If
				If changed Then
					_custom_str2 = value
					PropertyHasChanged("custom_str2")
				End If
			End Set
		End Property

		Private _custom_str3 As String
		<datamember()> _
		Public Overridable Property custom_str3 As String
			Get
				Return _custom_str3
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _custom_str3 IsNot Nothing Then changed = True 
				Else
					If Not value.Equals(_custom_str3) Then changed = True
				End If
				If changed Then
					_custom_str3 = value
					PropertyHasChanged("custom_str3")
				End If
			End Set
		End Property

		''' <summary>
		''' Starts False for a new instance. Each loader overwrites it only when its input carries a
		''' "selected" entry.
		''' </summary>
		Private _selected As Boolean
		''' <summary>
		''' selected has no column in EMPLOYEES and exists only in this record. Changing it raises
		''' PropertyHasChanged like any loaded field.
		''' </summary>
		<datamember()> _
		Public Overridable Property selected As Boolean
			Get
				Return _selected
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _selected <> value Then changed = True
				If changed Then
					_selected = value
					PropertyHasChanged("selected")
				End If
			End Set
		End Property


        ''' <summary>
        ''' Maps each field name to its CLR type, with nullable types wherever the column can be
        ''' NULL. The Boolean fields use non-nullable Boolean because every loader turns NULL into
        ''' False.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The capacity of 29 matches the 29 entries. The keys and types here must stay
            ' identical to those used in _FromDictionary, _ToDictionary and _FromSQLReader.
            Dim f As New Dictionary(Of String, Type)(29)
            ' Integer? here matches the empno backing field, so a caller that builds values from
            ' this map can hold Nothing for a NULL EMPNO.
            f("empno") = GetType(Integer?)
            f("lastname") = GetType(String)
            f("firstname") = GetType(String)
            f("initials") = GetType(String)
            ' Boolean rather than Boolean?, matching _aktief, so no value typed from this map can
            ' hold NULL for this key.
            f("aktief") = GetType(Boolean)
            ' The Date? entries match the nullable date fields that the reader loader fills with
            ' GetDateTime.
            f("datehire") = GetType(Date?)
            f("datedischarge") = GetType(Date?)
            f("useredit") = GetType(Integer?)
            f("empcode") = GetType(String)
            f("mobile") = GetType(String)
            f("secgroup") = GetType(String)
            f("email") = GetType(String)
            ' warehouse_name is listed like an EMPLOYEES column, although the select takes it from
            ' a joined table.
            f("warehouse_name") = GetType(String)
            f("branch_name") = GetType(String)
            f("is_autologout") = GetType(Boolean)
            f("is_fingerprintregistered") = GetType(Boolean)
            f("custom_date1") = GetType(Date?)
            f("custom_date2") = GetType(Date?)
            f("custom_date3") = GetType(Date?)
            f("custom_bool1") = GetType(Boolean)
            f("custom_bool2") = GetType(Boolean)
            f("custom_bool3") = GetType(Boolean)
            f("custom_int1") = GetType(Integer?)
            f("custom_int2") = GetType(Integer?)
            f("custom_int3") = GetType(Integer?)
            f("custom_str1") = GetType(String)
            f("custom_str2") = GetType(String)
            f("custom_str3") = GetType(String)
            ' selected is listed with the column fields, so a caller walking this map sees 29
            ' keys, the same set that _ToDictionary writes.
            f("selected") = GetType(Boolean)
            ' A new dictionary is built on every call, so a caller may change the returned map
            ' without affecting later calls.
            Return f
        End Function

        ''' <summary>
        ''' Writes the backing fields directly, so PropertyHasChanged is never raised while loading.
        ''' Keys that are absent leave the current values untouched, which makes a partial
        ''' dictionary a partial update.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' objval is reused for every key. Each TryGetValue overwrites it, and it is read only
            ' after a lookup that succeeded. If dict is Nothing, the first lookup throws
            ' NullReferenceException before any field has changed.
            Dim objval As Object = Nothing

            ' Key lookups use the comparer of the passed dictionary. With the default comparer,
            ' "EMPNO" would not match "empno".
            If dict.TryGetValue("empno", objval) Then
                ' DBNull is tested by reference against DBNull.Value, the single instance the
                ' framework uses for a database NULL.
                If objval Is System.DBNull.Value Then
                    _empno = Nothing
                Else
                    ' A value that CType cannot convert throws InvalidCastException part way
                    ' through. Fields assigned earlier in this method keep their new values. A
                    ' plain Nothing, as opposed to DBNull, also converts to Nothing here.
                    _empno = CType(objval, Integer?)
                End If
            End If

            If dict.TryGetValue("lastname", objval) Then
                If objval Is System.DBNull.Value Then
                    _lastname = Nothing
                Else
                    ' CType to String also converts other values, so a boxed Integer 42 is stored
                    ' as the text "42" rather than throwing.
                    _lastname = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("firstname", objval) Then
                If objval Is System.DBNull.Value Then
                    _firstname = Nothing
                Else
                    _firstname = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("initials", objval) Then
                If objval Is System.DBNull.Value Then
                    _initials = Nothing
                Else
                    _initials = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("aktief", objval) Then
                If objval Is System.DBNull.Value Then
                    ' A DBNull Boolean becomes False, so after loading, NULL and False cannot be
                    ' told apart.
                    _aktief = False
                Else
                    ' Visual Basic conversion rules apply here. Nothing becomes False, a number
                    ' becomes False only when it is 0, and strings such as "True" or "False" are
                    ' parsed.
                    _aktief = CType(objval, Boolean)
                End If
            End If

            If dict.TryGetValue("datehire", objval) Then
                If objval Is System.DBNull.Value Then
                    _datehire = Nothing
                Else
                    _datehire = CType(objval, Date?)
                End If
            End If

            If dict.TryGetValue("datedischarge", objval) Then
                If objval Is System.DBNull.Value Then
                    _datedischarge = Nothing
                Else
                    _datedischarge = CType(objval, Date?)
                End If
            End If

            If dict.TryGetValue("useredit", objval) Then
                If objval Is System.DBNull.Value Then
                    _useredit = Nothing
                Else
                    _useredit = CType(objval, Integer?)
                End If
            End If

            ' Each block follows the same three-way rule: an absent key leaves the field alone,
            ' DBNull clears it, and any other value is converted and stored.
            If dict.TryGetValue("empcode", objval) Then
                If objval Is System.DBNull.Value Then
                    _empcode = Nothing
                Else
                    _empcode = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("mobile", objval) Then
                If objval Is System.DBNull.Value Then
                    _mobile = Nothing
                Else
                    _mobile = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("secgroup", objval) Then
                If objval Is System.DBNull.Value Then
                    _secgroup = Nothing
                Else
                    _secgroup = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("email", objval) Then
                If objval Is System.DBNull.Value Then
                    _email = Nothing
                Else
                    _email = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("warehouse_name", objval) Then
                If objval Is System.DBNull.Value Then
                    _warehouse_name = Nothing
                Else
                    _warehouse_name = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("branch_name", objval) Then
                If objval Is System.DBNull.Value Then
                    _branch_name = Nothing
                Else
                    _branch_name = CType(objval, String)
                End If
            End If

            ' As with aktief, DBNull stores False, so a dictionary cannot make this field tell
            ' NULL apart from false.
            If dict.TryGetValue("is_autologout", objval) Then
                If objval Is System.DBNull.Value Then
                    _is_autologout = False
                Else
                    _is_autologout = CType(objval, Boolean)
                End If
            End If

            If dict.TryGetValue("is_fingerprintregistered", objval) Then
                If objval Is System.DBNull.Value Then
                    _is_fingerprintregistered = False
                Else
                    _is_fingerprintregistered = CType(objval, Boolean)
                End If
            End If

            ' Nothing and DBNull both leave this date empty: DBNull through this branch, and a
            ' plain Nothing through the CType below.
            If dict.TryGetValue("custom_date1", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_date1 = Nothing
                Else
                    _custom_date1 = CType(objval, Date?)
                End If
            End If

            If dict.TryGetValue("custom_date2", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_date2 = Nothing
                Else
                    _custom_date2 = CType(objval, Date?)
                End If
            End If

            If dict.TryGetValue("custom_date3", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_date3 = Nothing
                Else
                    _custom_date3 = CType(objval, Date?)
                End If
            End If

            If dict.TryGetValue("custom_bool1", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_bool1 = False
                Else
                    _custom_bool1 = CType(objval, Boolean)
                End If
            End If

            If dict.TryGetValue("custom_bool2", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_bool2 = False
                Else
                    _custom_bool2 = CType(objval, Boolean)
                End If
            End If

            If dict.TryGetValue("custom_bool3", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_bool3 = False
                Else
                    _custom_bool3 = CType(objval, Boolean)
                End If
            End If

            ' Handled like empno: DBNull clears the field, and a boxed Integer is stored as its
            ' value.
            If dict.TryGetValue("custom_int1", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_int1 = Nothing
                Else
                    _custom_int1 = CType(objval, Integer?)
                End If
            End If

            If dict.TryGetValue("custom_int2", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_int2 = Nothing
                Else
                    _custom_int2 = CType(objval, Integer?)
                End If
            End If

            If dict.TryGetValue("custom_int3", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_int3 = Nothing
                Else
                    _custom_int3 = CType(objval, Integer?)
                End If
            End If

            ' Handled like the other text keys: DBNull and a plain Nothing both end with the field
            ' set to Nothing.
            If dict.TryGetValue("custom_str1", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_str1 = Nothing
                Else
                    _custom_str1 = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("custom_str2", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_str2 = Nothing
                Else
                    _custom_str2 = CType(objval, String)
                End If
            End If

            If dict.TryGetValue("custom_str3", objval) Then
                If objval Is System.DBNull.Value Then
                    _custom_str3 = Nothing
                Else
                    _custom_str3 = CType(objval, String)
                End If
            End If

            ' A missing "selected" key keeps the current selection state. This lets a caller
            ' reload the other fields without clearing it.
            If dict.TryGetValue("selected", objval) Then
                ' Example: dict maps "selected" to True. _selected becomes True with no
                ' notification, even if it was False before.
                If objval Is System.DBNull.Value Then
                    _selected = False
                Else
                    _selected = CType(objval, Boolean)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Nullable fields that hold no value are stored as Nothing, not DBNull. Feeding this
        ''' result back into _FromDictionary therefore still restores them as Nothing. All 29 keys
        ''' are always present, including the Boolean ones.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity of 29 equals the number of keys added below.
            Dim objdict As New Dictionary(Of String, Object)(29)

            ' Values are boxed as they are. A nullable with a value is stored as its underlying
            ' Integer or Date.
            objdict("empno") = _empno
            ' Strings are stored as references. Strings cannot be changed in place, so later edits
            ' to the dictionary never alter the record.
            objdict("lastname") = _lastname
            objdict("firstname") = _firstname
            objdict("initials") = _initials
            ' Booleans are boxed as Boolean, and _FromDictionary converts them back with CType
            ' unchanged, so a round trip keeps every flag.
            objdict("aktief") = _aktief
            objdict("datehire") = _datehire
            objdict("datedischarge") = _datedischarge
            objdict("useredit") = _useredit
            objdict("empcode") = _empcode
            objdict("mobile") = _mobile
            objdict("secgroup") = _secgroup
            objdict("email") = _email
            ' The joined names are written out too, so a round trip through _FromDictionary keeps
            ' them even though they come from other tables.
            objdict("warehouse_name") = _warehouse_name
            objdict("branch_name") = _branch_name
            objdict("is_autologout") = _is_autologout
            objdict("is_fingerprintregistered") = _is_fingerprintregistered
            objdict("custom_date1") = _custom_date1
            objdict("custom_date2") = _custom_date2
            objdict("custom_date3") = _custom_date3
            objdict("custom_bool1") = _custom_bool1
            objdict("custom_bool2") = _custom_bool2
            objdict("custom_bool3") = _custom_bool3
            objdict("custom_int1") = _custom_int1
            objdict("custom_int2") = _custom_int2
            objdict("custom_int3") = _custom_int3
            objdict("custom_str1") = _custom_str1
            objdict("custom_str2") = _custom_str2
            objdict("custom_str3") = _custom_str3
            ' selected is included as well, so a round trip also carries the selection state.
            objdict("selected") = _selected
            ' Example: a record with empno 12 and no hire date yields "empno" as a boxed 12 and
            ' "datehire" as Nothing. _FromDictionary turns these back into 12 and Nothing.
            Return objdict
        End Function

        ''' <summary>
        ''' colidx must map these lowercase names to reader ordinals. A name missing from it leaves
        ''' that field as it was. The typed getters do no conversion, so each column's database type
        ''' has to match: an Int32 column for GetInt32, a date column for GetDateTime, and so on.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            ' idx is shared by every lookup and is read only inside the branch where TryGetValue
            ' has just set it.
            Dim idx As Integer = 0
            ' The reader must already sit on a row. This method never calls Read, so the caller
            ' advances the reader and calls this once per row. If colidx is Nothing, this first
            ' lookup throws NullReferenceException.
            If colidx.TryGetValue("empno", idx) Then
                ' IsDBNull has to come before the typed getter, because a typed getter cannot
                ' return a null value. Without this check, a NULL column would throw instead of
                ' clearing the field.
                If reader.IsDBNull(idx) Then
                    _empno = Nothing
                Else
                    ' Reassigns the backing field without raising PropertyHasChanged. Loading a
                    ' row therefore never marks it as changed.
                    _empno = reader.GetInt32(idx)
                End If
            End If

            ' Text columns use GetString, so each mapped ordinal must point at a character column.
            If colidx.TryGetValue("lastname", idx) Then
                If reader.IsDBNull(idx) Then
                    _lastname = Nothing
                Else
                    _lastname = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("firstname", idx) Then
                If reader.IsDBNull(idx) Then
                    _firstname = Nothing
                Else
                    _firstname = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("initials", idx) Then
                If reader.IsDBNull(idx) Then
                    _initials = Nothing
                Else
                    _initials = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("aktief", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL Boolean column loads as False, the same as an explicit false.
                    _aktief = False
                Else
                    _aktief = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("datehire", idx) Then
                If reader.IsDBNull(idx) Then
                    ' Example: a NULL DATEHIRE sets the field to Nothing, while a stored date
                    ' loads as a DateTime through GetDateTime.
                    _datehire = Nothing
                Else
                    _datehire = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("datedischarge", idx) Then
                If reader.IsDBNull(idx) Then
                    _datedischarge = Nothing
                Else
                    _datedischarge = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("useredit", idx) Then
                If reader.IsDBNull(idx) Then
                    _useredit = Nothing
                Else
                    _useredit = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("empcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _empcode = Nothing
                Else
                    _empcode = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("mobile", idx) Then
                If reader.IsDBNull(idx) Then
                    _mobile = Nothing
                Else
                    _mobile = reader.GetString(idx)
                End If
            End If

            ' secgroup comes from the joined security group table. NULL here means the
            ' SECURITYGROUPNO matched no group, was itself NULL, or matched a group whose
            ' DESCRIPTION is NULL.
            If colidx.TryGetValue("secgroup", idx) Then
                If reader.IsDBNull(idx) Then
                    _secgroup = Nothing
                Else
                    _secgroup = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("email", idx) Then
                If reader.IsDBNull(idx) Then
                    _email = Nothing
                Else
                    _email = reader.GetString(idx)
                End If
            End If

            ' The same applies to the warehouse name from STOCK_WAREHOUSE: no match or a NULL key
            ' loads as Nothing.
            If colidx.TryGetValue("warehouse_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _warehouse_name = Nothing
                Else
                    _warehouse_name = reader.GetString(idx)
                End If
            End If

            ' The same applies to the branch name from C_BRANCHES, which is NULL when BRANCHNO
            ' matches no branch.
            If colidx.TryGetValue("branch_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _branch_name = Nothing
                Else
                    _branch_name = reader.GetString(idx)
                End If
            End If

            ' A NULL here loads as False, the same as for the other Boolean columns.
            If colidx.TryGetValue("is_autologout", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_autologout = False
                Else
                    _is_autologout = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("is_fingerprintregistered", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_fingerprintregistered = False
                Else
                    _is_fingerprintregistered = reader.GetBoolean(idx)
                End If
            End If

            ' Any field whose name colidx lacks keeps its old value, so a reader with fewer
            ' columns updates only the fields it has.
            If colidx.TryGetValue("custom_date1", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_date1 = Nothing
                Else
                    _custom_date1 = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("custom_date2", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_date2 = Nothing
                Else
                    _custom_date2 = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("custom_date3", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_date3 = Nothing
                Else
                    _custom_date3 = reader.GetDateTime(idx)
                End If
            End If

            ' GetBoolean is read only after the NULL check, so these custom flags never throw on
            ' NULL, only on a column type the provider cannot read as Boolean.
            If colidx.TryGetValue("custom_bool1", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_bool1 = False
                Else
                    _custom_bool1 = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("custom_bool2", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_bool2 = False
                Else
                    _custom_bool2 = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("custom_bool3", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_bool3 = False
                Else
                    _custom_bool3 = reader.GetBoolean(idx)
                End If
            End If

            ' GetInt32 requires a 32-bit integer column, so the custom_int columns must keep that
            ' type for this loader to work.
            If colidx.TryGetValue("custom_int1", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_int1 = Nothing
                Else
                    _custom_int1 = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("custom_int2", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_int2 = Nothing
                Else
                    _custom_int2 = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("custom_int3", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_int3 = Nothing
                Else
                    _custom_int3 = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str1", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str1 = Nothing
                Else
                    _custom_str1 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str2", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str2 = Nothing
                Else
                    _custom_str2 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str3", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str3 = Nothing
                Else
                    _custom_str3 = reader.GetString(idx)
                End If
            End If

            ' The select always supplies 0 for this column, so the value comes from the query
            ' text, not from stored data.
            If colidx.TryGetValue("selected", idx) Then
                If reader.IsDBNull(idx) Then
                    _selected = False
                Else
                    _selected = reader.GetBoolean(idx)
                End If
            End If

        End Sub


        ''' <summary>
        ''' The text is a Visual Basic XML literal. .Value returns the element's text content, and
        ''' the CDATA section lets the query keep characters such as &lt; and &gt; without XML
        ''' escaping.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' Each LEFT JOIN keeps employees that have no security group, warehouse or branch.
                ' In those rows secgroup, warehouse_name and branch_name come back NULL and load
                ' as Nothing. An employee appears once only if each join key matches at most one
                ' row in the joined table.
                Return <sql><![CDATA[SELECT
  EMPLOYEES.EMPNO as EMPNO,
  EMPLOYEES.LASTNAME as LASTNAME,
  EMPLOYEES.FIRSTNAME as FIRSTNAME,
  EMPLOYEES.INITIALS as INITIALS,
  EMPLOYEES.AKTIEF as AKTIEF,
  EMPLOYEES.DATEHIRE as DATEHIRE,
  EMPLOYEES.DATEDISCHARGE as DATEDISCHARGE,
  EMPLOYEES.USEREDIT as USEREDIT,
  EMPLOYEES.EMPCODE as EMPCODE,
  EMPLOYEES.MOBILE as MOBILE,
  C_SECURITY_GROUP.DESCRIPTION AS secgroup,
  EMPLOYEES.EMAIL,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  C_BRANCHES.BRANCH_NAME,
  EMPLOYEES.IS_AUTOLOGOUT,
  EMPLOYEES.IS_FINGERPRINTREGISTERED,
  Employees.custom_date1,
Employees.custom_date2,
Employees.custom_date3,
Employees.custom_bool1,
Employees.custom_bool2,
Employees.custom_bool3,
Employees.custom_int1,
Employees.custom_int2,
Employees.custom_int3,
EMPLOYEES.CUSTOM_STR1,  
EMPLOYEES.CUSTOM_STR2,
EMPLOYEES.CUSTOM_STR3,
  0 as selected
FROM
  EMPLOYEES
  LEFT JOIN C_SECURITY_GROUP ON EMPLOYEES.SECURITYGROUPNO = C_SECURITY_GROUP.SECGROUPNO
  left join STOCK_WAREHOUSE on (EMPLOYEES.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)
  LEFT JOIN C_BRANCHES on (EMPLOYEES.BRANCHNO = C_BRANCHES.BRANCHNO)
  ]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Marked IgnoreDataMember, like the select text, so neither query is serialized with the
        ''' record.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' Wraps the full select text as a derived table, so the count covers exactly the
                ' rows the select returns. The two query texts must be edited together, or the
                ' counts and the loaded pages will disagree.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  EMPLOYEES.EMPNO as EMPNO,
  EMPLOYEES.LASTNAME as LASTNAME,
  EMPLOYEES.FIRSTNAME as FIRSTNAME,
  EMPLOYEES.INITIALS as INITIALS,
  EMPLOYEES.AKTIEF as AKTIEF,
  EMPLOYEES.DATEHIRE as DATEHIRE,
  EMPLOYEES.DATEDISCHARGE as DATEDISCHARGE,
  EMPLOYEES.USEREDIT as USEREDIT,
  EMPLOYEES.EMPCODE as EMPCODE,
  EMPLOYEES.MOBILE as MOBILE,
  C_SECURITY_GROUP.DESCRIPTION AS secgroup,
  EMPLOYEES.EMAIL,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  C_BRANCHES.BRANCH_NAME,
  EMPLOYEES.IS_AUTOLOGOUT,
  EMPLOYEES.IS_FINGERPRINTREGISTERED,
  Employees.custom_date1,
Employees.custom_date2,
Employees.custom_date3,
Employees.custom_bool1,
Employees.custom_bool2,
Employees.custom_bool3,
Employees.custom_int1,
Employees.custom_int2,
Employees.custom_int3,
EMPLOYEES.CUSTOM_STR1,  
EMPLOYEES.CUSTOM_STR2,
EMPLOYEES.CUSTOM_STR3,
  0 as selected
FROM
  EMPLOYEES
  LEFT JOIN C_SECURITY_GROUP ON EMPLOYEES.SECURITYGROUPNO = C_SECURITY_GROUP.SECGROUPNO
  left join STOCK_WAREHOUSE on (EMPLOYEES.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)
  LEFT JOIN C_BRANCHES on (EMPLOYEES.BRANCHNO = C_BRANCHES.BRANCHNO)
  )]]></sql>.Value
            End Get
        End Property

    End Class

End Namespace
