' Maps one row of the GL_LOAN_DETAIL table to an object derived from DDbase: the row key, three
' nullable foreign keys, two dates, a description and four decimal amounts. Each property setter
' passes the value through PropertyModify, compares it with the stored one and calls
' PropertyHasChanged only when it differs. Foreign-key setters also check that the referenced row
' exists and drop the cached related object. Related objects are fetched lazily through the _ddx
' data context by the load methods, or attached directly with the set methods. Rows come in
' through _FromSQLReader or _FromDictionary, which write the backing fields directly, and go out
' through _ToDictionary.
Imports melredor.DD.Employee
Imports melredor.DD.GL
Imports melredor.DD.Common
Imports System.Linq
Imports System.Linq.Expressions
Imports System.Data.SqlClient
Imports System.Data
Imports System.ComponentModel
Imports ServiceStack.Text
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.GL

''' <summary>
''' Serialized as a DataContract, so only members marked DataMember travel. The key plumbing and the
''' related objects are excluded with IgnoreDataMember, and the related objects are also hidden from
''' JSON with JsonIgnore.
''' </summary>
<DataContract()> _
<Serializable()> _
Public Class Gl_Loan_Detail
	Inherits DDbase

	''' <summary>
	''' Leaves every field at its default: key and amounts 0, nullable fields and related objects
	''' Nothing. The load methods cannot fetch anything until _ddx is set.
	''' </summary>
	Public Sub New()
	End Sub


	''' <summary>
	''' Name of database table 
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __table As String
		Get
			' Overrides DDbase to name the table this class maps to.
			Return "GL_LOAN_DETAIL"
		End Get
	End Property


	''' <summary>
	''' Value of the objects Primary Key 
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides Property __primarykey As Object
		Get
			Return loandetailno
		End Get
		Set(value As Object)
			' Goes through the loandetailno property, so the Object is converted to Integer and
			' PropertyHasChanged fires only for a new key.
			loandetailno = value
		End Set
	End Property


	''' <summary>
	''' Properrty name of primary key 
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' Must equal the property name, and it is also the key used by _FromDictionary,
			' _ToDictionary and _FromSQLReader.
			Return "loandetailno"
		End Get
	End Property


    ''' <summary>
    ''' Nice Primarykey for display
    ''' </summary>
    Public ReadOnly Property loandetailno_NiceID As String
        Get
            ' An unsaved object with key 0 renders as "0".
            Return loandetailno.ToString()
        End Get
    End Property


	<DataMember()> _
	Public Overridable Property loandetailno As Integer
		Get
			Return _loandetailno
		End Get
		Set
			Dim _chg As Boolean = False

			' PropertyModify may replace the incoming value; the comparison and the stored value
			' both use what it returns.
			Value = PropertyModify("loandetailno", Value)

			' Unlike the nullable foreign keys, 0 is kept as a real key here and there is no
			' existence check. Assigning the same key again raises no change.
			If _loandetailno <> Value Then
				_chg = True
			End If
			If _chg Then
				_loandetailno = Value
				PropertyHasChanged("loandetailno")

			End If
		End Set
	End Property
    Private _loandetailno As Integer


    ''' <summary>
	''' GL_LOAN
	''' </summary>
	<DataMember()> _
	Public Overridable Property loanno As Integer?
		Get
			Return _loanno
		End Get
		Set
			Dim _chg As Boolean = False

			' Zero means no loan. If a detail points at loan 5 and loanno is set to 0, it stores
			' Nothing, reports a change to loanno, and Loan then returns Nothing.
			If Value = 0 Then Value = Nothing

			Value = PropertyModify("loanno", Value)

			' Nothing to Nothing is no change; a value to Nothing, or a different value, is a
			' change. Equals is used because = on nullables yields Nothing when either side is
			' Nothing.
			If Not Value.HasValue Then
				If _loanno.HasValue Then _chg = True
			ElseIf Not Value.Equals(_loanno) Then
				_chg = True
			End If

			If _chg Then
				' The check runs only when a data context exists, the value is non-null, no load
				' is in progress and __checkForeignExists is on. It runs before any field is
				' written, so a failed lookup throws and leaves the old key and cached Loan in
				' place.
				If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.GL.Gl_Loan)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("GL_LOAN #{0} Does Not Exist In Database [Gl_Loan_Detail]", Value))
					End If
				End If

				' The cached Loan belongs to the old key, so it is dropped before the key changes
				' and the next Loan access fetches the new one.
				_Loan = Nothing
				_loanno = Value
				PropertyHasChanged("loanno")
			End If
		End Set
	End Property
	Private _loanno As Integer?

	''' <summary>
	''' Lazily returns the loan for loanno; with no key it returns Nothing without touching the data
	''' context. With a key but nothing cached, __AutoLoad decides. If true, loadLoan is called,
	''' which still leaves Nothing when _ddx is unset. If false, the getter throws, so callers must
	''' call loadLoan first.
	''' </summary>
	<JsonIgnore(), Browsable(True), IgnoreDataMember()> _
	Public Overridable ReadOnly Property Loan() As Global.melredor.GL.Gl_Loan
		Get
			If Not _loanno.HasValue Then
				Return Nothing
			End If
			If _Loan Is Nothing Then
                If Me.__AutoLoad Then
                    loadLoan()
                Else
                    Throw New Exception("Attempted to access Loan before calling loadLoan [GL_LOAN]")
                End If
			End If
			Return _Loan
		End Get
	End Property
	''' <summary>
	''' Cached related object, kept in step with _loanno by the loanno setter, loadLoan and setLoan.
	''' </summary>
	Private _Loan As Global.melredor.GL.Gl_Loan = Nothing

    ''' <summary>
    ''' Nice Foreignkey for display
    ''' </summary>
    Public ReadOnly Property loanno_NiceID As String
        Get
            ' A missing key gives Nothing rather than an empty string.
            If Not loanno.HasValue Then Return Nothing
            Return loanno.ToString()
        End Get
    End Property


    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches the current loanno.
    ''' </summary>
    Public Function isloadedLoan() As Boolean
        If _Loan Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached loan without touching loanno. The next Loan access reloads it or throws,
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadLoan()
        _Loan = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the loan for loanno through _ddx. reload forces a fetch even when a matching object
    ''' is cached, and cached uses LoadCached instead of Load. A missing context is ignored under
    ''' __AutoLoad and throws otherwise.
    ''' </summary>
    Public Sub loadLoan(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadLoan")
            End If
        End If

        ' No key means no related object, so any stale cache is cleared and nothing is fetched.
        If Not _loanno.HasValue Then
            _Loan = Nothing
            Exit Sub
        End If

        ' Skips the fetch when the cached object's key equals loanno. For example, cached loan 5
        ' with loanno 5 exits here; after loanno changes to 6 the test fails and loan 6 is loaded.
        If Not _Loan Is Nothing And Not reload Then
            If _Loan.__primarykey = _loanno Then
                'Already loaded
                Exit Sub
            End If
        End If
        If cached Then
            _Loan = ddx.LoadCached(Of Global.melredor.GL.Gl_Loan)(_loanno)
        Else
            _Loan = ddx.Load(Of Global.melredor.GL.Gl_Loan)(_loanno)
        End If
    End Sub

    ''' <summary>
    ''' Attaches a loan object directly and syncs loanno to its key without the loanno setter, so
    ''' PropertyModify and the existence check are not run.
    ''' </summary>
    Public Sub setLoan(ob As Global.melredor.GL.Gl_Loan)
        Dim _chg As Boolean
        ' First guess at a change: a different cached instance counts as one, and nothing cached
        ' counts too. Me.Loan returns the cache here without loading because isloadedLoan was
        ' true.
        If isloadedLoan() Then
            If Not Me.Loan Is ob Then
                _chg = True
            Else
                _chg = False
            End If
        Else
            _chg = True
        End If
        ' The object is cached before the key comparison, so the cache is replaced even when the
        ' key turns out unchanged.
        _Loan = ob
        ' Passing Nothing clears the key and keeps the earlier change flag. If the key already
        ' equals the object's key, no change is reported even for a different instance, so
        ' replacing cached loan 5 with another loan-5 object is silent. Otherwise the key is
        ' converted to Integer and a change is raised.
        If ob Is Nothing Then
            _loanno = Nothing
        ElseIf _loanno.HasValue AndAlso _loanno = ob.__primarykey Then
            _chg = False
        Else
            _loanno = Convert.ToInt32(ob.__primarykey)
            _chg = True
        End If
        If _chg Then
            PropertyHasChanged("loanno")
        End If

    End Sub


	''' <summary>
	''' Same zero-to-Nothing, change-detection and existence-check rules as loanno, checked against
	''' C_Audit_Trail; the cached Audit is dropped when the key changes.
	''' </summary>
	<DataMember()> _
	Public Overridable Property auditno As Integer?
		Get
			Return _auditno
		End Get
		Set
			Dim _chg As Boolean = False

			If Value = 0 Then Value = Nothing

			Value = PropertyModify("auditno", Value)

			If Not Value.HasValue Then
				If _auditno.HasValue Then _chg = True
			ElseIf Not Value.Equals(_auditno) Then
				_chg = True
			End If

			If _chg Then
				If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.Common.C_Audit_Trail)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Gl_Loan_Detail]", Value))
					End If
				End If

				_Audit = Nothing
				_auditno = Value
				PropertyHasChanged("auditno")
			End If
		End Set
	End Property
	Private _auditno As Integer?

	''' <summary>
	''' Lazy accessor with the same rules as Loan; with __AutoLoad off, loadAudit must run first.
	''' </summary>
	<JsonIgnore(), Browsable(True), IgnoreDataMember()> _
	Public Overridable ReadOnly Property Audit() As Global.melredor.Common.C_Audit_Trail
		Get
			If Not _auditno.HasValue Then
				Return Nothing
			End If
			If _Audit Is Nothing Then
                If Me.__AutoLoad Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
			End If
			Return _Audit
		End Get
	End Property
	Private _Audit As Global.melredor.Common.C_Audit_Trail = Nothing

    ''' <summary>
    ''' Nice Foreignkey for display
    ''' </summary>
    Public ReadOnly Property auditno_NiceID As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString()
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
    ''' Same fetch logic as loadLoan, for C_Audit_Trail rows keyed by auditno.
    ''' </summary>
    Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If
        End If

        If Not _auditno.HasValue Then
            _Audit = Nothing
            Exit Sub
        End If

        If Not _Audit Is Nothing And Not reload Then
            If _Audit.__primarykey = _auditno Then
                'Already loaded
                Exit Sub
            End If
        End If
        If cached Then
            _Audit = ddx.LoadCached(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = ddx.Load(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        End If
    End Sub

    ''' <summary>
    ''' Same syncing as setLoan: an object whose key already equals auditno raises no change.
    ''' </summary>
    Public Sub setAudit(ob As Global.melredor.Common.C_Audit_Trail)
        Dim _chg As Boolean
        If isloadedAudit() Then
            If Not Me.Audit Is ob Then
                _chg = True
            Else
                _chg = False
            End If
        Else
            _chg = True
        End If
        _Audit = ob
        If ob Is Nothing Then
            _auditno = Nothing
        ElseIf _auditno.HasValue AndAlso _auditno = ob.__primarykey Then
            _chg = False
        Else
            _auditno = Convert.ToInt32(ob.__primarykey)
            _chg = True
        End If
        If _chg Then
            PropertyHasChanged("auditno")
        End If

    End Sub


	''' <summary>
	''' Plain nullable date with no range rules; only PropertyModify and the change test apply.
	''' </summary>
	<DataMember()> _
	Public Overridable Property datum As Date?
		Get
			Return _datum
		End Get
		Set
			Dim _chg As Boolean = False

			Value = PropertyModify("datum", Value)

			If Not Value.HasValue Then
				If _datum.HasValue Then _chg = True
			ElseIf Not Value.Equals(_datum) Then
				_chg = True
			End If

			If _chg Then
				_datum = Value
				PropertyHasChanged("datum")
			End If
		End Set
	End Property
	Private _datum As Date?


	<DataMember()> _
	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set
			Dim _chg As Boolean = False
            ' Longer values keep only their first 255 characters, and the cut itself sets the
            ' change flag. So a 300-character value raises PropertyHasChanged even when its first
            ' 255 characters equal the stored text.
            If Not Value Is Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                _chg = True
            End If

			Value = PropertyModify("description", Value)

			' String.Equals is ordinal and case-sensitive, so "Abc" replacing "abc" counts as a
			' change.
			If Value Is Nothing Then
				If Not _description Is Nothing Then _chg = True
			ElseIf Not Value.Equals(_description) Then
				_chg = True
			End If

			If _chg Then
				_description = Value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	Private _description As String


	''' <summary>
	''' Same rules as loanno, checked against Employees. The dictionary key and database column for
	''' this value are edit_user, not edit_userno.
	''' </summary>
	<DataMember()> _
	Public Overridable Property edit_userno As Integer?
		Get
			Return _edit_userno
		End Get
		Set
			Dim _chg As Boolean = False

			If Value = 0 Then Value = Nothing

			Value = PropertyModify("edit_userno", Value)

			If Not Value.HasValue Then
				If _edit_userno.HasValue Then _chg = True
			ElseIf Not Value.Equals(_edit_userno) Then
				_chg = True
			End If

			If _chg Then
				If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Gl_Loan_Detail]", Value))
					End If
				End If

				_Edit_User = Nothing
				_edit_userno = Value
				PropertyHasChanged("edit_userno")
			End If
		End Set
	End Property
	Private _edit_userno As Integer?

	''' <summary>
	''' Lazy accessor with the same rules as Loan; with __AutoLoad off, loadEdit_User must run
	''' first.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Edit_User() As Global.melredor.Employee.Employees
		Get
			If Not _edit_userno.HasValue Then
				Return Nothing
			End If
			If _Edit_User Is Nothing Then
                If Me.__AutoLoad Then
                    loadEdit_User()
                Else
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
			End If
			Return _Edit_User
		End Get
	End Property
	Private _Edit_User As Global.melredor.Employee.Employees = Nothing

    ''' <summary>
    ''' Nice Foreignkey for display
    ''' </summary>
    Public ReadOnly Property edit_userno_NiceID As String
        Get
            If Not edit_userno.HasValue Then Return Nothing
            Return edit_userno.ToString()
        End Get
    End Property


    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub

    ''' <summary>
    ''' Same fetch logic as loadLoan, for Employees rows keyed by edit_userno.
    ''' </summary>
    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
        End If

        If Not _edit_userno.HasValue Then
            _Edit_User = Nothing
            Exit Sub
        End If

        If Not _Edit_User Is Nothing And Not reload Then
            If _Edit_User.__primarykey = _edit_userno Then
                'Already loaded
                Exit Sub
            End If
        End If
        If cached Then
            _Edit_User = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
        Else
            _Edit_User = ddx.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
        End If
    End Sub

    ''' <summary>
    ''' Same syncing as setLoan, applied to edit_userno.
    ''' </summary>
    Public Sub setEdit_User(ob As Global.melredor.Employee.Employees)
        Dim _chg As Boolean
        If isloadedEdit_User() Then
            If Not Me.Edit_User Is ob Then
                _chg = True
            Else
                _chg = False
            End If
        Else
            _chg = True
        End If
        _Edit_User = ob
        If ob Is Nothing Then
            _edit_userno = Nothing
        ElseIf _edit_userno.HasValue AndAlso _edit_userno = ob.__primarykey Then
            _chg = False
        Else
            _edit_userno = Convert.ToInt32(ob.__primarykey)
            _chg = True
        End If
        If _chg Then
            PropertyHasChanged("edit_userno")
        End If

    End Sub


	''' <summary>
	''' Nullable date with the same change rules as datum.
	''' </summary>
	<DataMember()> _
	Public Overridable Property edit_datetime As Date?
		Get
			Return _edit_datetime
		End Get
		Set
			Dim _chg As Boolean = False

			Value = PropertyModify("edit_datetime", Value)

			If Not Value.HasValue Then
				If _edit_datetime.HasValue Then _chg = True
			ElseIf Not Value.Equals(_edit_datetime) Then
				_chg = True
			End If

			If _chg Then
				_edit_datetime = Value
				PropertyHasChanged("edit_datetime")
			End If
		End Set
	End Property
	Private _edit_datetime As Date?


	<DataMember()> _
	Public Overridable Property interest_amount As Decimal
		Get
			Return _interest_amount
		End Get
		Set
			Dim _chg As Boolean = False

            ' Outside a load, values past the limits Main gives for precision 12 and scale 2 are
            ' clamped to them. While _ddx._loading is set the value is kept unchanged, and with no
            ' data context clamping always applies.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

			Value = PropertyModify("interest_amount", Value)

			' Decimal equality compares numeric value, so 1.5 replacing 1.50 is no change.
			If Not _interest_amount = Value Then
				_interest_amount = Value
				_chg = True
			End If

			If _chg Then
				PropertyHasChanged("interest_amount")
			End If
		End Set
	End Property
	Private _interest_amount As Decimal


	<DataMember()> _
	Public Overridable Property payment_amount As Decimal
		Get
			Return _payment_amount
		End Get
		Set
			Dim _chg As Boolean = False

            ' Same clamping and change rules as interest_amount.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

			Value = PropertyModify("payment_amount", Value)

			If Not _payment_amount = Value Then
				_payment_amount = Value
				_chg = True
			End If

			If _chg Then
				PropertyHasChanged("payment_amount")
			End If
		End Set
	End Property
	Private _payment_amount As Decimal


	<DataMember()> _
	Public Overridable Property principal_amount As Decimal
		Get
			Return _principal_amount
		End Get
		Set
			Dim _chg As Boolean = False

            ' Same clamping and change rules as interest_amount.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

			Value = PropertyModify("principal_amount", Value)

			If Not _principal_amount = Value Then
				_principal_amount = Value
				_chg = True
			End If

			If _chg Then
				PropertyHasChanged("principal_amount")
			End If
		End Set
	End Property
	Private _principal_amount As Decimal


	<DataMember()> _
	Public Overridable Property fee_amount As Decimal
		Get
			Return _fee_amount
		End Get
		Set
			Dim _chg As Boolean = False

            ' Same clamping and change rules as interest_amount.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

			Value = PropertyModify("fee_amount", Value)

			If Not _fee_amount = Value Then
				_fee_amount = Value
				_chg = True
			End If

			If _chg Then
				PropertyHasChanged("fee_amount")
			End If
		End Set
	End Property
	Private _fee_amount As Decimal

	''' <summary>
	''' Field map handed to SanitizeDictionary. Besides the column keys it has Loan, Audit and
	''' Edit_User entries typed Integer?, and it lists the employee key as edit_user.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		' The default comparer is case-sensitive, so edit_user and Edit_User are distinct keys
		' here.
		Dim l As New Dictionary(Of String, Type)(11) From {
		 {"loandetailno", GetType(Integer)},
		 {"loanno", GetType(Integer?)},
		 {"Loan", GetType(Integer?)},
		 {"auditno", GetType(Integer?)},
		 {"Audit", GetType(Integer?)},
		 {"datum", GetType(Date?)},
		 {"description", GetType(String)},
		 {"edit_user", GetType(Integer?)},
		 {"Edit_User", GetType(Integer?)},
		 {"edit_datetime", GetType(Date?)},
		 {"interest_amount", GetType(Decimal)},
		 {"payment_amount", GetType(Decimal)},
		 {"principal_amount", GetType(Decimal)},
		 {"fee_amount", GetType(Decimal)}
		}
		Return l
	End Function

	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		' Applies the base SanitizeDictionary with this class's field map; what it keeps or
		' converts is decided there.
		Return SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Copies values into the backing fields, skipping the setters. There is no PropertyModify,
	''' change notification, existence check, clamping or truncation, and cached related objects are
	''' left as they are. DBNull clears a field, which for Integer and Decimal fields means 0.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of System.String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim o As Object = Nothing
		' Each key is read only when present, so a partial dictionary updates only those fields.
		If dict.TryGetValue("loandetailno", o) Then
			If o Is DBNull.Value Then
				_loandetailno = Nothing
			Else
				_loandetailno = CType(o, Integer)
			End If
		End If
		If dict.TryGetValue("loanno", o) Then
			If o Is DBNull.Value Then
				_loanno = Nothing
			Else
				_loanno = CType(o, Integer?)
			End If
		End If
		If dict.TryGetValue("auditno", o) Then
			If o Is DBNull.Value Then
				_auditno = Nothing
			Else
				_auditno = CType(o, Integer?)
			End If
		End If
		If dict.TryGetValue("datum", o) Then
			If o Is DBNull.Value Then
				_datum = Nothing
			Else
				_datum = CType(o, Date?)
			End If
		End If
		If dict.TryGetValue("description", o) Then
			If o Is DBNull.Value Then
				_description = Nothing
			Else
				_description = CType(o, String)
			End If
		End If
		' The employee key is read from edit_user, matching _ToDictionary and the reader column.
		If dict.TryGetValue("edit_user", o) Then
			If o Is DBNull.Value Then
				_edit_userno = Nothing
			Else
				_edit_userno = CType(o, Integer?)
			End If
		End If
		If dict.TryGetValue("edit_datetime", o) Then
			If o Is DBNull.Value Then
				_edit_datetime = Nothing
			Else
				_edit_datetime = CType(o, Date?)
			End If
		End If
		If dict.TryGetValue("interest_amount", o) Then
			If o Is DBNull.Value Then
				_interest_amount = Nothing
			Else
				_interest_amount = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("payment_amount", o) Then
			If o Is DBNull.Value Then
				_payment_amount = Nothing
			Else
				_payment_amount = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("principal_amount", o) Then
			If o Is DBNull.Value Then
				_principal_amount = Nothing
			Else
				_principal_amount = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("fee_amount", o) Then
			If o Is DBNull.Value Then
				_fee_amount = Nothing
			Else
				_fee_amount = CType(o, Decimal)
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the raw backing values under the keys _FromDictionary reads, so a round trip
	''' restores every column. Related objects are not included, and null values stay Nothing rather
	''' than DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of System.String, Object)
		Dim l As New Dictionary(Of String, Object)(11) From {
		 {"loandetailno", _loandetailno},
		 {"loanno", _loanno},
		 {"auditno", _auditno},
		 {"datum", _datum},
		 {"description", _description},
		 {"edit_user", _edit_userno},
		 {"edit_datetime", _edit_datetime},
		 {"interest_amount", _interest_amount},
		 {"payment_amount", _payment_amount},
		 {"principal_amount", _principal_amount},
		 {"fee_amount", _fee_amount}
		}
		Return l
	End Function

	''' <summary>
	''' Fills the backing fields from the reader's current row, using colidx to map column names to
	''' ordinals. Columns absent from colidx are skipped, so a query selecting only some columns
	''' still works. Like _FromDictionary, it bypasses the setters.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("loandetailno", idx) Then
			If reader.IsDBNull(idx) Then
				_loandetailno = Nothing
			Else
				' GetInt32, GetDateTime, GetString and GetDecimal expect the column's provider
				' type to match the requested type.
				_loandetailno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("loanno", idx) Then
			If reader.IsDBNull(idx) Then
				_loanno = Nothing
			Else
				_loanno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("auditno", idx) Then
			If reader.IsDBNull(idx) Then
				_auditno = Nothing
			Else
				_auditno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("datum", idx) Then
			If reader.IsDBNull(idx) Then
				_datum = Nothing
			Else
				_datum = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("description", idx) Then
			If reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("edit_user", idx) Then
			If reader.IsDBNull(idx) Then
				_edit_userno = Nothing
			Else
				_edit_userno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("edit_datetime", idx) Then
			If reader.IsDBNull(idx) Then
				_edit_datetime = Nothing
			Else
				_edit_datetime = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("interest_amount", idx) Then
			If reader.IsDBNull(idx) Then
				_interest_amount = Nothing
			Else
				' Math.Min caps the stored amount at the maximum for precision 12 and scale 2, so
				' any larger database value arrives reduced to that maximum.
				_interest_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("payment_amount", idx) Then
			If reader.IsDBNull(idx) Then
				_payment_amount = Nothing
			Else
				_payment_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("principal_amount", idx) Then
			If reader.IsDBNull(idx) Then
				_principal_amount = Nothing
			Else
				_principal_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("fee_amount", idx) Then
			If reader.IsDBNull(idx) Then
				_fee_amount = Nothing
			Else
				_fee_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
	End Sub

End Class

End Namespace
