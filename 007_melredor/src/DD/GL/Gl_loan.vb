' Holds one row of the GL_LOAN table, keyed by an integer loanno. It carries the loan's
' description, start date, term in months, yearly interest rate, fixed payment, fee amount and
' interest-only flag, plus key numbers that link four Glaccount rows and one C_Vattable row. Every
' property setter passes the value through PropertyModify, compares it with the stored field and,
' only on a real difference, stores it and calls PropertyHasChanged; the decimal setters first
' clamp to the limits Main gives for 12, 2 unless the context is loading. Each key number pairs
' with a lazily loaded object: changing the number clears the cached object, the load methods
' fetch it through the MelreDorContext held in _ddx, and the set methods write the object's key
' back. _FromDictionary and _FromSQLReader fill the fields directly, bypassing the setters, and
' _ToDictionary exports them under the same names.
Imports melredor.GL
Imports melredor.Common
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace DD.GL
''' <summary>
''' Only members marked DataMember are written by data-contract serialization. The related-object
''' properties carry IgnoreDataMember and JsonIgnore, so a serialized loan carries the account and
''' VAT key numbers but never the loaded objects.
''' </summary>
<Serializable,DataContract> _
Public Class Gl_Loan
	Inherits DDbase
	#Region " Base Methods "
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __table() As String
		Get
			' The column names used in _FromSQLReader and in the dictionary methods are expected
			' to be columns of this table.
			Return "GL_LOAN"
		End Get
	End Property
	''' <summary>This records primary key value</summary>
	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			' Both accessors go through the loanno property, so assigning the key runs
			' PropertyModify and the change notification like any other assignment.
			return loanno
		End Get
		Set(ByVal value As Object)
			' CInt raises InvalidCastException for text that is not a number, and a value of
			' Nothing becomes key 0.
			loanno = CInt(value)
		End Set
	End Property
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			' Must match the "loanno" key used in _Fields, _ToDictionary and the reader column
			' map.
			return "loanno"
		End Get
	End Property
	#End Region

	''' <summary>
	''' The _From methods write these backing fields directly; only the property setters apply
	''' truncation, clamping, existence checks and change notification.
	''' </summary>
	Private _loanno As Integer
	Private _description As String
	Private _begin_date As Nullable(Of DateTime)
	Private _term_months As Integer
	Private _interest_rate_pa As Decimal
	''' <summary>
	''' The setter never keeps zero here because it turns 0 into Nothing, but the _From methods can
	''' store 0 as it arrives.
	''' </summary>
	Private _loan_accountno As Nullable(Of Integer)
	''' <summary>
	''' Cache for the loaded Loan_Account object. Nothing means either that there is no key or that
	''' the object is not loaded yet, and isloadedLoan_Account cannot tell these apart.
	''' </summary>
	Private _Loan_Account As melredor.GL.Glaccount = Nothing
	Private _interest_accountno As Nullable(Of Integer)
	Private _Interest_Account As melredor.GL.Glaccount = Nothing
	Private _payment_accountno As Nullable(Of Integer)
	Private _Payment_Account As melredor.GL.Glaccount = Nothing
	Private _fixedpayment As Decimal
	Private _fee_amount As Decimal
	Private _fee_accountno As Nullable(Of Integer)
	Private _Fee_Account As melredor.GL.Glaccount = Nothing
	Private _fee_vatno As Nullable(Of Integer)
	Private _Fee_Vat As melredor.Common.C_Vattable = Nothing
	Private _is_interest_only As Boolean
	
	
	''' <summary>
	''' Text form of the key; a record whose key is still 0 gives "0".
	''' </summary>
	Public ReadOnly Property loanno_NiceID() As String
		Get
			Return loanno.ToString
		End Get
	End Property

    <DataMember()> _
	Public Overridable Property loanno() As Integer
		Get
			Return _loanno
		End Get
		Set(ByVal value As Integer)
            Dim changed As Boolean = False

            ' The value returned by PropertyModify, not the one passed in, is what gets compared
            ' and stored.
            value = PropertyModify("loanno", value)

            ' Assigning the number already stored raises no PropertyHasChanged.
            If _loanno <> value Then changed = True

            If changed Then
                _loanno = value
                PropertyHasChanged("loanno")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
            Dim changed As Boolean = False

            ' A string over 255 characters keeps its first 255. Truncation alone sets changed, so
            ' a long string whose first 255 characters equal the stored text still raises
            ' PropertyHasChanged.
            If Not value Is Nothing Then
                If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                End If
            End If
            ' PropertyModify runs after truncation, so whatever it returns is stored without a
            ' second length check.
            value = PropertyModify("description", value)

            ' Two Nothing values count as equal. Otherwise String.Equals compares ordinally and
            ' case-sensitively, so "Loan" replacing "loan" is a change, and an empty string
            ' replacing Nothing is a change too.
            If value Is Nothing Then
                If Not _description Is Nothing Then changed = True
            Else
                If Not value.Equals(_description) Then changed = True
            End If

            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property begin_date() As Nullable(Of DateTime)
		Get
			Return _begin_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
            Dim changed As Boolean = False

            value = PropertyModify("begin_date", value)

            ' Clearing a date that is already empty is no change. Nullable Equals compares
            ' DateTime ticks, so two dates that differ only in Kind count as equal.
            If Not value.HasValue Then
                    If _begin_date.HasValue Then changed = True
            Else
                If Not value.Equals(_begin_date) Then changed = True
            End If

            If changed Then
                _begin_date = value
                PropertyHasChanged("begin_date")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property term_months() As Integer
		Get
			Return _term_months
		End Get
		Set(ByVal value As Integer)
            Dim changed As Boolean = False

            value = PropertyModify("term_months", value)

            If _term_months <> value Then changed = True

            If changed Then
                _term_months = value
                PropertyHasChanged("term_months")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property interest_rate_pa() As Decimal
		Get
			Return _interest_rate_pa
		End Get
		Set(ByVal value As Decimal)
            Dim changed As Boolean = False

            ' A value above Main.MaxValuePrecisionScale(12, 2) is capped, and one below the
            ' minimum is raised. This happens only when no context is attached or the context is
            ' not loading, so values arriving during a load are kept as given.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' Only the range is enforced and the fraction is not rounded, so 4.125 stays 4.125.
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

            ' The clamp runs before PropertyModify, so a value returned by PropertyModify is
            ' stored as it is.
            value = PropertyModify("interest_rate_pa", value)

            If _interest_rate_pa <> value Then changed = True

            If changed Then
                _interest_rate_pa = value
                PropertyHasChanged("interest_rate_pa")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property loan_accountno() As Nullable(Of Integer)
		Get
			Return _loan_accountno
		End Get
		Set(ByVal value As Nullable(Of Integer))
            ' Zero means no account. Comparing a Nothing value with 0 yields Nothing, which If
            ' treats as False, so Nothing stays Nothing and 0 becomes Nothing.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("loan_accountno", value)

            ' Clearing an already empty key is no change. Re-assigning the same number does
            ' nothing either, which leaves any loaded Loan_Account in place.
            If Not value.HasValue Then
                    If _loan_accountno.HasValue Then changed = True
            Else
                If Not value.Equals(_loan_accountno) Then changed = True
            End If

            If changed Then
                ' The existence lookup runs only when a context is attached, the key is not empty,
                ' the context is not loading and __checkForeignExists is set. A missing account
                ' throws DatabaseNotFoundException before any field is touched, so the old key
                ' stays.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Loan]", value))
                End If

                ' Dropping the cached object makes the next Loan_Account access load the account
                ' for the new number instead of returning the previous one.
                _Loan_Account = Nothing

                _loan_accountno = value

                PropertyHasChanged("loan_accountno")
            End If
		End Set
	End Property

	<Newtonsoft.Json.JsonIgnore,IgnoreDataMember,Browsable(true)> _
	Public Overridable ReadOnly Property Loan_Account() As melredor.GL.Glaccount
		Get 
            ' With no key the property is Nothing and no load is attempted.
            If not _loan_accountno.HasValue Then
                Return Nothing
            End If
            ' Without __AutoLoad the caller must call loadLoan_Account first. With __AutoLoad but
            ' no context, loadLoan_Account returns quietly and the property yields Nothing.
            If _Loan_Account Is Nothing Then
                If __AutoLoad Then
                    loadLoan_Account()
                Else
					Throw New Exception("Attempted to access Loan_Account before calling loadLoan_Account [GLACCOUNT]")
				End If
            End If
			Return _Loan_Account
		End Get
	End Property
        ''' <summary>
        ''' Nothing when no account is set; otherwise the number as text, e.g. "42".
        ''' </summary>
        Public ReadOnly Property loan_accountno_NiceID() As String
            Get
                If loan_accountno Is Nothing Then Return Nothing
                Return loan_accountno.ToString
            End Get
        End Property
    
	''' <summary>
	''' True only when an object is cached; a key that is set but not yet loaded gives False.
	''' </summary>
	Public Function isloadedLoan_Account() As Boolean
		If _Loan_Account Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Forgets the cached object but keeps the key, so the next access or load fetches it again.
	''' </summary>
	Public Sub unloadLoan_Account()
		_Loan_Account = Nothing
	End Sub
	''' <summary>
	''' Loads the account for the current key through the context. reload forces a fetch, and cached
	''' selects LoadCached instead of Load.
	''' </summary>
	Public Sub loadLoan_Account(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		' A missing context is silent under __AutoLoad, so the lazy getter can return Nothing;
		' without __AutoLoad it raises an error.
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadLoan_Account")
		End If
        	' An empty key clears any cached object and never calls the context.
        	If not _loan_accountno.HasValue Then 
            	_Loan_Account = Nothing
            	Exit Sub
        	End If
		' A cached object is kept only when reload is False and its __primarykey equals the stored
		' number. After the number changes through the _From methods, the mismatch causes a fresh
		' load.
		If Not _Loan_Account Is Nothing AndAlso Not reload Then
			If _Loan_Account Is Nothing OrElse _Loan_Account.__primarykey <> _loan_accountno Then
			Else
			    Exit Sub
			End If
		End If
		If cached Then
			_Loan_Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_loan_accountno)
		Else
			_Loan_Account = ddx.Load(Of melredor.GL.Glaccount)(_loan_accountno)
		End If
	End Sub
    ''' <summary>
    ''' Stores the object and copies its key into the field behind loan_accountno without running
    ''' that property's setter, so PropertyModify and the existence check are skipped.
    ''' </summary>
    Public Sub setLoan_Account(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        ' The first guess at changed compares object references when an object is loaded, and
        ' assumes a change otherwise.
        If isloadedLoan_Account() Then
            If Loan_Account IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Loan_Account = ob
        ' Passing Nothing clears the key and keeps the earlier guess. So clearing while nothing is
        ' loaded still raises PropertyHasChanged, even when the key was already empty.
        If ob Is Nothing Then
            _loan_accountno = Nothing
        ElseIf _loan_accountno.HasValue AndAlso _loan_accountno = ob.__primarykey Then
            changed = False
        Else
            ' Convert.ToInt32 throws if the object's key cannot be converted to Integer.
            _loan_accountno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("loan_accountno")
    End Sub


    <DataMember()> _
	Public Overridable Property interest_accountno() As Nullable(Of Integer)
		Get
			Return _interest_accountno
		End Get
		Set(ByVal value As Nullable(Of Integer))
            ' Same zero-to-Nothing rule as loan_accountno.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("interest_accountno", value)

            If Not value.HasValue Then
                    If _interest_accountno.HasValue Then changed = True
            Else
                If Not value.Equals(_interest_accountno) Then changed = True
            End If

            If changed Then
                ' Same existence rule, checked against Glaccount; the old key survives a failed
                ' check.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Loan]", value))
                End If

                ' Cleared so that Interest_Account loads the account for the new number.
                _Interest_Account = Nothing

                _interest_accountno = value

                PropertyHasChanged("interest_accountno")
            End If
		End Set
	End Property

	<Newtonsoft.Json.JsonIgnore,IgnoreDataMember,Browsable(true)> _
	Public Overridable ReadOnly Property Interest_Account() As melredor.GL.Glaccount
		Get 
            If not _interest_accountno.HasValue Then
                Return Nothing
            End If
            ' Lazy load as for Loan_Account; an exception is raised when __AutoLoad is off and
            ' nothing has been loaded.
            If _Interest_Account Is Nothing Then
                If __AutoLoad Then
                    loadInterest_Account()
                Else
					Throw New Exception("Attempted to access Interest_Account before calling loadInterest_Account [GLACCOUNT]")
				End If
            End If
			Return _Interest_Account
		End Get
	End Property
        Public ReadOnly Property interest_accountno_NiceID() As String
            Get
                If interest_accountno Is Nothing Then Return Nothing
                Return interest_accountno.ToString
            End Get
        End Property
    
	Public Function isloadedInterest_Account() As Boolean
		If _Interest_Account Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadInterest_Account()
		_Interest_Account = Nothing
	End Sub
	Public Sub loadInterest_Account(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadInterest_Account")
		End If
        	If not _interest_accountno.HasValue Then 
            	_Interest_Account = Nothing
            	Exit Sub
        	End If
		' Reuses the cached account only when its key still matches interest_accountno.
		If Not _Interest_Account Is Nothing AndAlso Not reload Then
			If _Interest_Account Is Nothing OrElse _Interest_Account.__primarykey <> _interest_accountno Then
			Else
			    Exit Sub
			End If
		End If
		If cached Then
			_Interest_Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_interest_accountno)
		Else
			_Interest_Account = ddx.Load(Of melredor.GL.Glaccount)(_interest_accountno)
		End If
	End Sub
    ''' <summary>
    ''' Follows the setLoan_Account rules: a matching key raises no notification, and Nothing clears
    ''' the key.
    ''' </summary>
    Public Sub setInterest_Account(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If isloadedInterest_Account() Then
            If Interest_Account IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Interest_Account = ob
        If ob Is Nothing Then
            _interest_accountno = Nothing
        ElseIf _interest_accountno.HasValue AndAlso _interest_accountno = ob.__primarykey Then
            changed = False
        Else
            _interest_accountno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("interest_accountno")
    End Sub


    <DataMember()> _
	Public Overridable Property payment_accountno() As Nullable(Of Integer)
		Get
			Return _payment_accountno
		End Get
		Set(ByVal value As Nullable(Of Integer))
            ' Zero becomes Nothing here too, so payment_accountno is either empty or a non-zero
            ' account number.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("payment_accountno", value)

            If Not value.HasValue Then
                    If _payment_accountno.HasValue Then changed = True
            Else
                If Not value.Equals(_payment_accountno) Then changed = True
            End If

            If changed Then
                ' A payment account that is not found throws before the key or cache changes.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Loan]", value))
                End If

                ' Cleared so that Payment_Account fetches the account for the new number.
                _Payment_Account = Nothing

                _payment_accountno = value

                PropertyHasChanged("payment_accountno")
            End If
		End Set
	End Property

	<Newtonsoft.Json.JsonIgnore,IgnoreDataMember,Browsable(true)> _
	Public Overridable ReadOnly Property Payment_Account() As melredor.GL.Glaccount
		Get 
            If not _payment_accountno.HasValue Then
                Return Nothing
            End If
            ' Lazy load under __AutoLoad; otherwise loadPayment_Account must be called first.
            If _Payment_Account Is Nothing Then
                If __AutoLoad Then
                    loadPayment_Account()
                Else
					Throw New Exception("Attempted to access Payment_Account before calling loadPayment_Account [GLACCOUNT]")
				End If
            End If
			Return _Payment_Account
		End Get
	End Property
        Public ReadOnly Property payment_accountno_NiceID() As String
            Get
                If payment_accountno Is Nothing Then Return Nothing
                Return payment_accountno.ToString
            End Get
        End Property
    
	Public Function isloadedPayment_Account() As Boolean
		If _Payment_Account Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadPayment_Account()
		_Payment_Account = Nothing
	End Sub
	Public Sub loadPayment_Account(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadPayment_Account")
		End If
        	If not _payment_accountno.HasValue Then 
            	_Payment_Account = Nothing
            	Exit Sub
        	End If
		' Skips the fetch only when the cached account's key equals payment_accountno and reload
		' is False.
		If Not _Payment_Account Is Nothing AndAlso Not reload Then
			If _Payment_Account Is Nothing OrElse _Payment_Account.__primarykey <> _payment_accountno Then
			Else
			    Exit Sub
			End If
		End If
		If cached Then
			_Payment_Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_payment_accountno)
		Else
			_Payment_Account = ddx.Load(Of melredor.GL.Glaccount)(_payment_accountno)
		End If
	End Sub
    ''' <summary>
    ''' Writes the object's key without the existence check; an object whose key equals the stored
    ''' one raises no PropertyHasChanged.
    ''' </summary>
    Public Sub setPayment_Account(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If isloadedPayment_Account() Then
            If Payment_Account IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Payment_Account = ob
        If ob Is Nothing Then
            _payment_accountno = Nothing
        ElseIf _payment_accountno.HasValue AndAlso _payment_accountno = ob.__primarykey Then
            changed = False
        Else
            _payment_accountno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("payment_accountno")
    End Sub


    <DataMember()> _
	Public Overridable Property fixedpayment() As Decimal
		Get
			Return _fixedpayment
		End Get
		Set(ByVal value As Decimal)
            Dim changed As Boolean = False

            ' Same clamp as interest_rate_pa, skipped while the context is loading.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

            ' Notification fires only if the clamped and modified value differs from the stored
            ' one, so setting twice the same over-limit value raises it once.
            value = PropertyModify("fixedpayment", value)

            If _fixedpayment <> value Then changed = True

            If changed Then
                _fixedpayment = value
                PropertyHasChanged("fixedpayment")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property fee_amount() As Decimal
		Get
			Return _fee_amount
		End Get
		Set(ByVal value As Decimal)
            Dim changed As Boolean = False

            ' Same clamp as the other decimal fields; a value that is clamped to the stored amount
            ' raises no change.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("fee_amount", value)

            If _fee_amount <> value Then changed = True

            If changed Then
                _fee_amount = value
                PropertyHasChanged("fee_amount")
            End If
		End Set
	End Property

    <DataMember()> _
	Public Overridable Property fee_accountno() As Nullable(Of Integer)
		Get
			Return _fee_accountno
		End Get
		Set(ByVal value As Nullable(Of Integer))
            ' Zero becomes Nothing before PropertyModify sees the value.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("fee_accountno", value)

            If Not value.HasValue Then
                    If _fee_accountno.HasValue Then changed = True
            Else
                If Not value.Equals(_fee_accountno) Then changed = True
            End If

            If changed Then
                ' The fee account must exist in Glaccount when the check is enabled.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Loan]", value))
                End If

                ' Cleared so that Fee_Account fetches the account for the new number.
                _Fee_Account = Nothing

                _fee_accountno = value

                PropertyHasChanged("fee_accountno")
            End If
		End Set
	End Property

	<Newtonsoft.Json.JsonIgnore,IgnoreDataMember,Browsable(true)> _
	Public Overridable ReadOnly Property Fee_Account() As melredor.GL.Glaccount
		Get 
            If not _fee_accountno.HasValue Then
                Return Nothing
            End If
            ' Lazy load under __AutoLoad; otherwise an exception tells the caller to call
            ' loadFee_Account.
            If _Fee_Account Is Nothing Then
                If __AutoLoad Then
                    loadFee_Account()
                Else
					Throw New Exception("Attempted to access Fee_Account before calling loadFee_Account [GLACCOUNT]")
				End If
            End If
			Return _Fee_Account
		End Get
	End Property
        Public ReadOnly Property fee_accountno_NiceID() As String
            Get
                If fee_accountno Is Nothing Then Return Nothing
                Return fee_accountno.ToString
            End Get
        End Property
    
	Public Function isloadedFee_Account() As Boolean
		If _Fee_Account Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadFee_Account()
		_Fee_Account = Nothing
	End Sub
	Public Sub loadFee_Account(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadFee_Account")
		End If
        	If not _fee_accountno.HasValue Then 
            	_Fee_Account = Nothing
            	Exit Sub
        	End If
		' Reuses the cached fee account only when its key matches fee_accountno.
		If Not _Fee_Account Is Nothing AndAlso Not reload Then
			If _Fee_Account Is Nothing OrElse _Fee_Account.__primarykey <> _fee_accountno Then
			Else
			    Exit Sub
			End If
		End If
		If cached Then
			_Fee_Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_fee_accountno)
		Else
			_Fee_Account = ddx.Load(Of melredor.GL.Glaccount)(_fee_accountno)
		End If
	End Sub
    ''' <summary>
    ''' Same key and notification rules as setLoan_Account.
    ''' </summary>
    Public Sub setFee_Account(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If isloadedFee_Account() Then
            If Fee_Account IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Fee_Account = ob
        If ob Is Nothing Then
            _fee_accountno = Nothing
        ElseIf _fee_accountno.HasValue AndAlso _fee_accountno = ob.__primarykey Then
            changed = False
        Else
            _fee_accountno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("fee_accountno")
    End Sub


    <DataMember()> _
	Public Overridable Property fee_vatno() As Nullable(Of Integer)
		Get
			Return _fee_vatno
		End Get
		Set(ByVal value As Nullable(Of Integer))
            ' Zero becomes Nothing, so there is no VAT row 0.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False

            value = PropertyModify("fee_vatno", value)

            If Not value.HasValue Then
                    If _fee_vatno.HasValue Then changed = True
            Else
                If Not value.Equals(_fee_vatno) Then changed = True
            End If

            If changed Then
                ' The check looks in the C_Vattable table instead of Glaccount, and its error
                ' names C_VATTABLE.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Gl_Loan]", value))
                End If

                ' Cleared so that Fee_Vat loads the C_Vattable row for the new number.
                _Fee_Vat = Nothing

                _fee_vatno = value

                PropertyHasChanged("fee_vatno")
            End If
		End Set
	End Property

	<Newtonsoft.Json.JsonIgnore,IgnoreDataMember,Browsable(true)> _
	Public Overridable ReadOnly Property Fee_Vat() As melredor.Common.C_Vattable
		Get 
            If not _fee_vatno.HasValue Then
                Return Nothing
            End If
            ' Lazy load of the VAT row under __AutoLoad; otherwise loadFee_Vat must run first.
            If _Fee_Vat Is Nothing Then
                If __AutoLoad Then
                    loadFee_Vat()
                Else
					Throw New Exception("Attempted to access Fee_Vat before calling loadFee_Vat [C_VATTABLE]")
				End If
            End If
			Return _Fee_Vat
		End Get
	End Property
        Public ReadOnly Property fee_vatno_NiceID() As String
            Get
                If fee_vatno Is Nothing Then Return Nothing
                Return fee_vatno.ToString
            End Get
        End Property
    
	Public Function isloadedFee_Vat() As Boolean
		If _Fee_Vat Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadFee_Vat()
		_Fee_Vat = Nothing
	End Sub
	Public Sub loadFee_Vat(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadFee_Vat")
		End If
        	If not _fee_vatno.HasValue Then 
            	_Fee_Vat = Nothing
            	Exit Sub
        	End If
		' Reuses the cached VAT row only when its key still equals fee_vatno.
		If Not _Fee_Vat Is Nothing AndAlso Not reload Then
			If _Fee_Vat Is Nothing OrElse _Fee_Vat.__primarykey <> _fee_vatno Then
			Else
			    Exit Sub
			End If
		End If
		If cached Then
			_Fee_Vat = ddx.LoadCached(Of melredor.Common.C_Vattable)(_fee_vatno)
		Else
			_Fee_Vat = ddx.Load(Of melredor.Common.C_Vattable)(_fee_vatno)
		End If
	End Sub
    ''' <summary>
    ''' Same rules as the account setters, but for a C_Vattable object.
    ''' </summary>
    Public Sub setFee_Vat(ByVal ob As melredor.Common.C_Vattable)
        Dim changed As Boolean
        If isloadedFee_Vat() Then
            If Fee_Vat IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Fee_Vat = ob
        If ob Is Nothing Then
            _fee_vatno = Nothing
        ElseIf _fee_vatno.HasValue AndAlso _fee_vatno = ob.__primarykey Then
            changed = False
        Else
            _fee_vatno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("fee_vatno")
    End Sub


    <DataMember()> _
	Public Overridable Property is_interest_only() As Boolean
		Get
			Return _is_interest_only
		End Get
		Set(ByVal value As Boolean)
            Dim changed As Boolean = False

            value = PropertyModify("is_interest_only", value)

            ' Only an actual flip between True and False raises PropertyHasChanged.
            If _is_interest_only <> value Then changed = True

            If changed Then
                _is_interest_only = value
                PropertyHasChanged("is_interest_only")
            End If
		End Set
	End Property

	''' <summary>
	''' Name-to-type map passed to DDbase.SanitizeDictionary, rebuilt on every call. The capacity of
	''' 13 is only an initial size; the dictionary grows to hold all 18 entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		Dim d As New Dictionary(Of String,Type)(13)

        d("loanno") = GetType(Integer)
        d("description") = GetType(String)
        d("begin_date") = GetType(Nullable(Of DateTime))
        d("term_months") = GetType(Integer)
        d("interest_rate_pa") = GetType(Decimal)
        d("loan_accountno") = GetType(Nullable(Of Integer))
        ' Object-named entries such as Loan_Account are typed as the nullable key number, not as
        ' Glaccount.
        d("Loan_Account") = GetType(Nullable(Of Integer))
        d("interest_accountno") = GetType(Nullable(Of Integer))
        d("Interest_Account") = GetType(Nullable(Of Integer))
        d("payment_accountno") = GetType(Nullable(Of Integer))
        d("Payment_Account") = GetType(Nullable(Of Integer))
        d("fixedpayment") = GetType(Decimal)
        d("fee_amount") = GetType(Decimal)
        d("fee_accountno") = GetType(Nullable(Of Integer))
        d("Fee_Account") = GetType(Nullable(Of Integer))
        d("fee_vatno") = GetType(Nullable(Of Integer))
        ' Fee_Vat is likewise typed as the nullable key number rather than as C_Vattable.
        d("Fee_Vat") = GetType(Nullable(Of Integer))
        d("is_interest_only") = GetType(Boolean)

        Return d
	End Function

	''' <summary>
	''' Shared, so a dictionary can be cleaned before any instance exists; the accepted names and
	''' types come from _Fields.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Writes fields straight from the dictionary, with no PropertyModify, truncation, clamping,
	''' existence check or PropertyHasChanged, and leaves cached related objects as they are. A key
	''' missing from the dictionary leaves its field unchanged, while DBNull resets the field to 0,
	''' Nothing or False.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object),Optional ByVal sanitize As Boolean=False)
		' With sanitize set, the rest of the method works on the dictionary returned by
		' _SanitizeDictionary.
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim value As Object = Nothing
        If dict.TryGetValue("loanno", value) Then
             If value Is DBnull.Value Then
                _loanno = 0
             Else
                ' CInt rounds fractional input half to even, so 3.5 gives 4 and 2.5 gives 2.
                _loanno = CInt (value)
             End If
        End If
        If dict.TryGetValue("description", value) Then
             If value Is DBnull.Value Then
                _description = Nothing
             Else
                ' Strings longer than 255 characters are kept here, unlike in the description
                ' setter.
                _description = CStr (value)
             End If
        End If
        If dict.TryGetValue("begin_date", value) Then
             If value Is DBnull.Value Then
                _begin_date = Nothing
             Else
                ' A value of Nothing leaves the date empty; a value of another type must be
                ' convertible to DateTime or the cast throws.
                _begin_date =  CType( value,Nullable(Of DateTime))
             End If
        End If
        If dict.TryGetValue("term_months", value) Then
             If value Is DBnull.Value Then
                _term_months = 0
             Else
                _term_months = CInt (value)
             End If
        End If
        If dict.TryGetValue("interest_rate_pa", value) Then
             If value Is DBnull.Value Then
                _interest_rate_pa = 0
             Else
                ' No clamping is applied here, so a value outside the setter's limits is stored as
                ' given.
                _interest_rate_pa = CDec (value)
             End If
        End If
        If dict.TryGetValue("loan_accountno", value) Then
             If value Is DBnull.Value Then
                _loan_accountno = Nothing
             Else
                ' A 0 in the dictionary is stored as 0, not turned into Nothing as the setter
                ' would.
                _loan_accountno =  CType( value,Nullable(Of Integer))
             End If
        End If
        If dict.TryGetValue("interest_accountno", value) Then
             If value Is DBnull.Value Then
                _interest_accountno = Nothing
             Else
                _interest_accountno =  CType( value,Nullable(Of Integer))
             End If
        End If
        If dict.TryGetValue("payment_accountno", value) Then
             If value Is DBnull.Value Then
                _payment_accountno = Nothing
             Else
                _payment_accountno =  CType( value,Nullable(Of Integer))
             End If
        End If
        If dict.TryGetValue("fixedpayment", value) Then
             If value Is DBnull.Value Then
                _fixedpayment = 0
             Else
                _fixedpayment = CDec (value)
             End If
        End If
        If dict.TryGetValue("fee_amount", value) Then
             If value Is DBnull.Value Then
                _fee_amount = 0
             Else
                _fee_amount = CDec (value)
             End If
        End If
        If dict.TryGetValue("fee_accountno", value) Then
             If value Is DBnull.Value Then
                _fee_accountno = Nothing
             Else
                _fee_accountno =  CType( value,Nullable(Of Integer))
             End If
        End If
        If dict.TryGetValue("fee_vatno", value) Then
             If value Is DBnull.Value Then
                _fee_vatno = Nothing
             Else
                _fee_vatno =  CType( value,Nullable(Of Integer))
             End If
        End If
        If dict.TryGetValue("is_interest_only", value) Then
             If value Is DBnull.Value Then
                _is_interest_only = False
             Else
                ' CBool treats any nonzero number as True and accepts the strings "True" and
                ' "False".
                _is_interest_only = CBool (value)
             End If
        End If
	End Sub
    
	''' <summary>
	''' Exports the 13 stored fields under the names _FromDictionary reads, so its output can be fed
	''' back for a round trip. Empty nullable fields are written as Nothing rather than DBNull, and
	''' loaded objects are not included.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim cd As New Dictionary(Of String, Object)(13)
        cd("loanno") = _loanno
        cd("description") = _description
        cd("begin_date") = _begin_date
        cd("term_months") = _term_months
        cd("interest_rate_pa") = _interest_rate_pa
        cd("loan_accountno") = _loan_accountno
        cd("interest_accountno") = _interest_accountno
        cd("payment_accountno") = _payment_accountno
        cd("fixedpayment") = _fixedpayment
        cd("fee_amount") = _fee_amount
        cd("fee_accountno") = _fee_accountno
        cd("fee_vatno") = _fee_vatno
        cd("is_interest_only") = _is_interest_only
		Return cd
	End Function
	''' <summary>
	''' colidx maps column names to reader ordinals, and a column absent from it leaves its field
	''' unchanged. The typed getters apply no conversion here, so each column must already hold the
	''' matching type; like _FromDictionary, this path skips setters and notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
        If colidx.TryGetValue("loanno", i) Then
            If reader.IsDBNull(i) Then
                _loanno = 0
            Else
                _loanno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("begin_date", i) Then
            If reader.IsDBNull(i) Then
                _begin_date = Nothing
            Else
                _begin_date = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("term_months", i) Then
            If reader.IsDBNull(i) Then
                _term_months = 0
            Else
                _term_months = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("interest_rate_pa", i) Then
            If reader.IsDBNull(i) Then
                _interest_rate_pa = 0
            Else
                ' Only the upper limit applies when reading, whatever the state of _loading: a
                ' stored rate above the limit is read as the limit, while one below the minimum is
                ' kept.
                _interest_rate_pa = Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("loan_accountno", i) Then
            If reader.IsDBNull(i) Then
                _loan_accountno = Nothing
            Else
                ' A 0 in the column is kept as 0 rather than becoming Nothing.
                _loan_accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("interest_accountno", i) Then
            If reader.IsDBNull(i) Then
                _interest_accountno = Nothing
            Else
                _interest_accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("payment_accountno", i) Then
            If reader.IsDBNull(i) Then
                _payment_accountno = Nothing
            Else
                _payment_accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("fixedpayment", i) Then
            If reader.IsDBNull(i) Then
                _fixedpayment = 0
            Else
                ' Same upper-only cap as the rate.
                _fixedpayment = Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("fee_amount", i) Then
            If reader.IsDBNull(i) Then
                _fee_amount = 0
            Else
                ' Same upper-only cap; a fee below the minimum is read unchanged.
                _fee_amount = Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("fee_accountno", i) Then
            If reader.IsDBNull(i) Then
                _fee_accountno = Nothing
            Else
                _fee_accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("fee_vatno", i) Then
            If reader.IsDBNull(i) Then
                _fee_vatno = Nothing
            Else
                _fee_vatno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_interest_only", i) Then
            If reader.IsDBNull(i) Then
                _is_interest_only = False
            Else
                ' IsDBNull is tested before each typed getter, since those getters cannot return a
                ' null.
                _is_interest_only = reader.GetBoolean(i)
            End If
        End If
	End Sub
	
End Class
End Namespace
