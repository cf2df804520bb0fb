' Defines part of the Inv_Invoice data object: Decimal amount columns, a transaction date, a
' voucher string, a flag, and nullable foreign keys to a till, an Employees row, a recurring
' invoice, a quote and a sales order. Every setter follows the same sequence: normalise the input,
' pass it through PropertyModify, compare it with the backing field, and only on a real change
' store it and call PropertyHasChanged. Each foreign key has a navigation object that is loaded on
' demand and cached in a private field. The key setters discard that cache, the load methods fill
' it from the _ddx context, and the set methods write object and key together. Range clamping,
' existence checks and autoloading all depend on whether _ddx is present and whether it is in its
' _loading state.
Imports melredor.Employee
Imports melredor.Invoice
Imports melredor.Quote
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.Invoice

Partial Public Class Inv_Invoice
    Inherits DDbase

    ''' <summary>
    ''' Serialised amount held to the bounds Main reports for precision 12, scale 2; the other
    ''' Decimal properties below reuse this clamp-then-notify sequence.
    ''' </summary>
    <DataMember()>
    Public Overridable Property taxtotal() As Decimal
        Get
            Return _taxtotal
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            ' Out-of-range input is replaced by the bound, not rejected: anything above
            ' Main.MaxValuePrecisionScale(12, 2) is stored as exactly that value.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                ' Clamping is skipped while the context is loading, so values read from storage
                ' are kept even if they fall outside the range; with no context the clamp always
                ' applies.
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            ' PropertyModify runs after clamping and its return value is what gets compared and
            ' stored, so a hook result outside the range is not clamped again.
            Value = PropertyModify("taxtotal", Value)
            ' An equal value leaves the field untouched and raises no notification, so assigning
            ' the current amount again does nothing.
            If _taxtotal <> Value Then changed = True
            
            If changed = True Then
                _taxtotal = Value
                PropertyHasChanged("taxtotal")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Backing key for the till; Nothing means no till, and the setter never stores 0.
    ''' </summary>
    Private _tillno? As Integer
    <DataMember()>
    Public Overridable Property tillno As Integer?
        Get
            Return _tillno
        End Get
        Set(ByVal Value As Integer?)
            ' A zero key is normalised to Nothing, so tillno = 0 clears the link. For Nothing
            ' input the comparison yields Nothing, which If treats as False, so the value passes
            ' through unchanged.
            If Value = 0 Then Value = Nothing
            Dim changed As Boolean = False
            Value = PropertyModify("tillno", Value)
            ' Nullable comparison done by hand: clearing counts as a change only if a key was set;
            ' otherwise Equals compares the new key with the old one, including when the old one
            ' is Nothing.
            If Value Is Nothing Then
                If _tillno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_tillno) Then changed = True
            End If

            If changed Then
                ' The existence check runs before any state is touched, so a missing till throws
                ' DatabaseNotFoundException and leaves the key, the cache and notifications as
                ' they were. It is skipped when there is no context, when the key is being
                ' cleared, while the context is loading, or when __checkForeignExists is off.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then If _ddx.Exists(Of Inv_Tillno)(Value) = False Then Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                ' Drops the cached till so the next Till access loads the row for the new key
                ' instead of returning the old object.
                _Till = Nothing
                _tillno = Value
                PropertyHasChanged("tillno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The navigation object is excluded from JSON and data-contract serialisation, so only tillno
    ''' is carried; it is still shown to property browsers.
    ''' </summary>
    <IgnoreDataMemberAttribute()>
    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Till As Inv_Tillno
        Get
            ' No key means no till, so no load is attempted and no exception is thrown.
            If _tillno Is Nothing Then Return Nothing
            If _Till Is Nothing Then
                ' With __AutoLoad the first access triggers loadTill; if _ddx is missing, that
                ' call returns silently and the getter yields Nothing even though tillno is set.
                If __AutoLoad = True Then
                    loadTill()
                Else
                    ' Without autoload, callers must call loadTill first; a set key with an empty
                    ' cache throws here.
                    Throw New System.Exception("Attempted to access Till before calling loadTill" & " [" & "INV_TILLNO" & "]")
                End If
            End If
            Return _Till
        End Get
    End Property
    ''' <summary>
    ''' The key rendered as text for display, or Nothing when it is unset; for example, tillno 17
    ''' gives "17".
    ''' </summary>
    Public ReadOnly Property tillno_NiceID() As String
        Get
            If tillno Is Nothing Then Return Nothing
            Return tillno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether the cache holds an object; it does not check that the object still
    ''' matches tillno.
    ''' </summary>
    Public Function isloadedTill() As Boolean
        If _Till Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Clears only the cached object and keeps tillno, so the next Till access reloads or throws
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadTill()
        _Till = Nothing
    End Sub

    ''' <summary>
    ''' Fills the till cache from the context. reload forces a fresh fetch even when a matching
    ''' object is cached; cached selects LoadCached instead of Load.
    ''' </summary>
    Public Sub loadTill(Optional ByVal reload As Boolean = False,
                                                Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        ' A missing context is tolerated only under autoload, where it leaves the cache empty;
        ' otherwise it throws.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set" & " - " & "loadTill")
            End If
        End If
        ' With no key the cache is cleared rather than loaded.
        If _tillno Is Nothing Then
            _Till = Nothing
            Exit Sub
        End If
        If _Till IsNot Nothing Then
            ' A cached till whose __primarykey equals tillno is kept unless reload is True; a
            ' cached object for a different key falls through and is replaced.
            If reload = False AndAlso ((_Till Is Nothing OrElse CType(_Till, Inv_Tillno).__primarykey = _tillno)) Then Exit Sub
        End If
        ' Whatever the context returns is stored as is, so a result of Nothing leaves Till empty
        ' and the next autoload access tries again.
        If cached Then
            _Till = ddx.LoadCached(Of Inv_Tillno)(_tillno)
        Else
            _Till = ddx.Load(Of Inv_Tillno)(_tillno)
        End If
    End Sub

    ''' <summary>
    ''' Links a till object directly, updating the cache and the key together without the
    ''' PropertyModify call or the existence check used by the tillno setter.
    ''' </summary>
    Public Sub setTill(ByVal ob As Inv_Tillno)
        Dim changed As Boolean
        ' Assumes a change unless the same instance is already cached; reading Till here does not
        ' trigger a load because isloadedTill has already confirmed the cache is filled.
        If isloadedTill() Then
            If Till Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Till = ob

        ' Passing Nothing clears the key; the flag is True on every path that reaches here with
        ' Nothing, so setTill(Nothing) always raises a tillno notification, even when no till was
        ' set.
        If ob Is Nothing Then
            _tillno = Nothing
        Else
            ' Matching keys override the flag to False, so swapping in a different instance of the
            ' same row raises no notification.
            If _tillno IsNot Nothing AndAlso _tillno = ob.__primarykey Then
                changed = False
            Else
                ' The key is taken from the object's __primarykey via Convert.ToInt32, and any key
                ' change raises a notification.
                _tillno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            ' Only the key name is announced; the navigation object gets no notification of its
            ' own.
            PropertyHasChanged("tillno")
        End If
    End Sub

    ''' <summary>
    ''' Same clamp to precision 12, scale 2 as taxtotal, followed by the hook, with a notification
    ''' only on a real difference.
    ''' </summary>
    <DataMember()>
    Public Overridable Property totalex() As Decimal
        Get
            Return _totalex
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            Value = PropertyModify("totalex", Value)
            If _totalex <> Value Then changed = True
            
            If changed = True Then
                _totalex = Value
                PropertyHasChanged("totalex")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Follows the same rules as totalex; a value below Main.MinValuePrecisionScale(12, 2) is
    ''' raised to that bound unless the context is loading.
    ''' </summary>
    <DataMember()>
    Public Overridable Property totalinc() As Decimal
        Get
            Return _totalinc
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            Value = PropertyModify("totalinc", Value)
            If _totalinc <> Value Then changed = True
            
            If changed = True Then
                _totalinc = Value
                PropertyHasChanged("totalinc")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Nullable date with no range check or normalisation; only the hook and change detection
    ''' apply.
    ''' </summary>
    <DataMember()>
    Public Overridable Property transactiondate As DateTime?
        Get
            Return _transactiondate
        End Get
        Set(ByVal Value As DateTime?)
            Dim changed As Boolean = False
            
            Value = PropertyModify("transactiondate", Value)
            ' Clearing counts as a change only if a date was stored; otherwise DateTime? Equals
            ' decides.
            If Value Is Nothing Then
                If _transactiondate IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_transactiondate) Then changed = True
            End If

            If changed = True Then
                _transactiondate = Value
                PropertyHasChanged("transactiondate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Employees key, following the same zero-to-Nothing and existence-check rules as tillno.
    ''' </summary>
    Private _usereditno? As Integer
    <DataMember()>
    Public Overridable Property usereditno As Integer?
        Get
            Return _usereditno
        End Get
        Set(ByVal Value As Integer?)
            If Value = 0 Then Value = Nothing
            Dim changed As Boolean = False
            Value = PropertyModify("usereditno", Value)
            If Value Is Nothing Then
                If _usereditno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_usereditno) Then changed = True
            End If

            If changed Then
                ' A key with no Employees row throws before the cached Useredit is dropped, so the
                ' old link stays intact.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then If _ddx.Exists(Of Employees)(Value) = False Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                _Useredit = Nothing
                _usereditno = Value
                PropertyHasChanged("usereditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Employees object for usereditno, loaded on demand and hidden from serialisation like Till.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <IgnoreDataMemberAttribute()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Useredit As Employees
        Get
            If _usereditno Is Nothing Then Return Nothing
            If _Useredit Is Nothing Then
                If __AutoLoad = True Then
                    ' Autoload path; with no context it returns Nothing rather than failing.
                    loadUseredit()
                Else
                    Throw New System.Exception("Attempted to access Useredit before calling loadUseredit" & " [" & "EMPLOYEES" & "]")
                End If
            End If
            Return _Useredit
        End Get
    End Property
    Public ReadOnly Property usereditno_NiceID() As String
        Get
            If usereditno Is Nothing Then Return Nothing
            Return usereditno.ToString()
        End Get
    End Property
    Public Function isloadedUseredit() As Boolean
        If _Useredit Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadUseredit()
        _Useredit = Nothing
    End Sub

    ''' <summary>
    ''' Same load rules as loadTill: a cached object with a matching key is reused unless reload is
    ''' set, and the cached flag chooses between LoadCached and Load.
    ''' </summary>
    Public Sub loadUseredit(Optional ByVal reload As Boolean = False,
                                                Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set" & " - " & "loadUseredit")
            End If
        End If
        If _usereditno Is Nothing Then
            _Useredit = Nothing
            Exit Sub
        End If
        If _Useredit IsNot Nothing Then
            If reload = False AndAlso ((_Useredit Is Nothing OrElse CType(_Useredit, Employees).__primarykey = _usereditno)) Then Exit Sub
        End If
        If cached Then
            _Useredit = ddx.LoadCached(Of Employees)(_usereditno)
        Else
            _Useredit = ddx.Load(Of Employees)(_usereditno)
        End If
    End Sub

    ''' <summary>
    ''' Writes the cache and usereditno together; a different instance with the same key raises no
    ''' notification, while passing Nothing always raises a usereditno notification.
    ''' </summary>
    Public Sub setUseredit(ByVal ob As Employees)
        Dim changed As Boolean
        If isloadedUseredit() Then
            If Useredit Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Useredit = ob

        If ob Is Nothing Then
            _usereditno = Nothing
        Else
            If _usereditno IsNot Nothing AndAlso _usereditno = ob.__primarykey Then
                changed = False
            Else
                _usereditno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            PropertyHasChanged("usereditno")
        End If
    End Sub

    ''' <summary>
    ''' Free text limited to 50 characters.
    ''' </summary>
    <DataMember()>
    Public Overridable Property voucher_no() As String
        Get
            Return _voucher_no
        End Get
        Set(ByVal Value As String)
            Dim changed As Boolean = False
            ' Longer input is cut to its first 50 characters, so a 60-character voucher keeps
            ' characters 1 to 50. The flag is set here, before PropertyModify and the comparison,
            ' so a truncated assignment is stored and notified even when the result equals the
            ' current value.
            If Value IsNot Nothing AndAlso Value.Length > 50 Then
                Value = Value.Substring(0, 50)
                changed = True
            End If 
            Value = PropertyModify("voucher_no", Value)
            ' Otherwise, clearing counts as a change only if text was stored, and String.Equals
            ' compares ordinally and case-sensitively.
            If Value Is Nothing Then
            If _voucher_no IsNot Nothing Then changed = True
        Else
            If Not Value.Equals(_voucher_no) Then changed = True
            End If
            
            If changed = True Then
                _voucher_no = Value
                PropertyHasChanged("voucher_no")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Amount with the same 12,2 clamp, which is skipped during loading.
    ''' </summary>
    <DataMember()>
    Public Overridable Property deposit_paid() As Decimal
        Get
            Return _deposit_paid
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            Value = PropertyModify("deposit_paid", Value)
            If _deposit_paid <> Value Then changed = True
            
            If changed = True Then
                _deposit_paid = Value
                PropertyHasChanged("deposit_paid")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Plain flag with no normalisation: just the hook, and a notification when the value flips.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_amount_not_on_account_depost() As Boolean
        Get
            Return _is_amount_not_on_account_depost
        End Get
        Set(ByVal Value As Boolean)
            Dim changed As Boolean = False
            
            Value = PropertyModify("is_amount_not_on_account_depost", Value)
            If _is_amount_not_on_account_depost <> Value Then changed = True
            If changed = True Then
                _is_amount_not_on_account_depost = Value
                PropertyHasChanged("is_amount_not_on_account_depost")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Decimal clamped like deposit_paid; outside loading, a value below the minimum bound is
    ''' stored as that bound.
    ''' </summary>
    <DataMember()>
    Public Overridable Property deposit_on_invoice() As Decimal
        Get
            Return _deposit_on_invoice
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            Value = PropertyModify("deposit_on_invoice", Value)
            If _deposit_on_invoice <> Value Then changed = True
            
            If changed = True Then
                _deposit_on_invoice = Value
                PropertyHasChanged("deposit_on_invoice")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Key into Inv_Recur_Invoice with the tillno rules: 0 becomes Nothing and an unchanged value
    ''' is ignored.
    ''' </summary>
    Private _recurinvoiceno? As Integer
    <DataMember()>
    Public Overridable Property recurinvoiceno As Integer?
        Get
            Return _recurinvoiceno
        End Get
        Set(ByVal Value As Integer?)
            If Value = 0 Then Value = Nothing
            Dim changed As Boolean = False
            Value = PropertyModify("recurinvoiceno", Value)
            If Value Is Nothing Then
                If _recurinvoiceno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_recurinvoiceno) Then changed = True
            End If

            If changed Then
                ' Existence is checked against Inv_Recur_Invoice before the cached Recurinvoice is
                ' dropped and the key replaced.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then If _ddx.Exists(Of Global.melredor.Invoice.Inv_Recur_Invoice)(Value) = False Then Throw New DatabaseNotFoundException(String.Format("INV_RECUR_INVOICE #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                _Recurinvoice = Nothing
                _recurinvoiceno = Value
                PropertyHasChanged("recurinvoiceno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recurring invoice object loaded on demand; Nothing when recurinvoiceno is unset.
    ''' </summary>
    <Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    <IgnoreDataMemberAttribute()>
    Public Overridable ReadOnly Property Recurinvoice As Global.melredor.Invoice.Inv_Recur_Invoice
        Get
            If _recurinvoiceno Is Nothing Then Return Nothing
            If _Recurinvoice Is Nothing Then
                If __AutoLoad = True Then
                    loadRecurinvoice()
                Else
                    Throw New System.Exception("Attempted to access Recurinvoice before calling loadRecurinvoice" & " [" & "INV_RECUR_INVOICE" & "]")
                End If
            End If
            Return _Recurinvoice
        End Get
    End Property
    Public ReadOnly Property recurinvoiceno_NiceID() As String
        Get
            If recurinvoiceno Is Nothing Then Return Nothing
            Return recurinvoiceno.ToString()
        End Get
    End Property
    Public Function isloadedRecurinvoice() As Boolean
        If _Recurinvoice Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadRecurinvoice()
        _Recurinvoice = Nothing
    End Sub

    ''' <summary>
    ''' Loads the recurring invoice under the same guards as loadTill; a cached object whose key
    ''' differs from recurinvoiceno is fetched again even without reload.
    ''' </summary>
    Public Sub loadRecurinvoice(Optional ByVal reload As Boolean = False,
                                                Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set" & " - " & "loadRecurinvoice")
            End If
        End If
        If _recurinvoiceno Is Nothing Then
            _Recurinvoice = Nothing
            Exit Sub
        End If
        If _Recurinvoice IsNot Nothing Then
            If reload = False AndAlso ((_Recurinvoice Is Nothing OrElse CType(_Recurinvoice, Global.melredor.Invoice.Inv_Recur_Invoice).__primarykey = _recurinvoiceno)) Then Exit Sub
        End If
        If cached Then
            _Recurinvoice = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Recur_Invoice)(_recurinvoiceno)
        Else
            _Recurinvoice = ddx.Load(Of Global.melredor.Invoice.Inv_Recur_Invoice)(_recurinvoiceno)
        End If
    End Sub

    ''' <summary>
    ''' Links a recurring invoice object; its __primarykey is converted with Convert.ToInt32 and
    ''' becomes recurinvoiceno.
    ''' </summary>
    Public Sub setRecurinvoice(ByVal ob As Global.melredor.Invoice.Inv_Recur_Invoice)
        Dim changed As Boolean
        If isloadedRecurinvoice() Then
            If Recurinvoice Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Recurinvoice = ob

        If ob Is Nothing Then
            _recurinvoiceno = Nothing
        Else
            If _recurinvoiceno IsNot Nothing AndAlso _recurinvoiceno = ob.__primarykey Then
                changed = False
            Else
                _recurinvoiceno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            PropertyHasChanged("recurinvoiceno")
        End If
    End Sub

    ''' <summary>
    ''' Loyalty amount with the same clamp to precision 12, scale 2.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_loyalty_points() As Decimal
        Get
            Return _amount_loyalty_points
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            Value = PropertyModify("amount_loyalty_points", Value)
            If _amount_loyalty_points <> Value Then changed = True
            
            If changed = True Then
                _amount_loyalty_points = Value
                PropertyHasChanged("amount_loyalty_points")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Clamped and notified in the same way as amount_loyalty_points.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_loyalty_currency() As Decimal
        Get
            Return _amount_loyalty_currency
        End Get
        Set(ByVal Value As Decimal)
            Dim changed As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                Value = Main.MaxValuePrecisionScale(12, 2)
            End If 
            End If 
            If Value < Main.MinValuePrecisionScale(12, 2) Then 
                If _ddx Is Nothing OrElse _ddx._loading = False Then 
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If 
            End If 
            Value = PropertyModify("amount_loyalty_currency", Value)
            If _amount_loyalty_currency <> Value Then changed = True
            
            If changed = True Then
                _amount_loyalty_currency = Value
                PropertyHasChanged("amount_loyalty_currency")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Quote key; assigning either 0 or Nothing clears it, and quote existence is checked when the
    ''' context allows.
    ''' </summary>
    Private _quoteno? As Integer
    <DataMember()>
    Public Overridable Property quoteno As Integer?
        Get
            Return _quoteno
        End Get
        Set(ByVal Value As Integer?)
            If Value = 0 Then Value = Nothing
            Dim changed As Boolean = False
            Value = PropertyModify("quoteno", Value)
            If Value Is Nothing Then
                If _quoteno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_quoteno) Then changed = True
            End If

            If changed Then
                ' During loading, or with __checkForeignExists off, a quote key is stored without
                ' any lookup.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then If _ddx.Exists(Of melredor.Quote.Quote)(Value) = False Then Throw New DatabaseNotFoundException(String.Format("QUOTE #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                _Quote = Nothing
                _quoteno = Value
                PropertyHasChanged("quoteno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quote object resolved from quoteno on first access when autoload is on.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <IgnoreDataMemberAttribute()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Quote As melredor.Quote.Quote
        Get
            If _quoteno Is Nothing Then Return Nothing
            If _Quote Is Nothing Then
                If __AutoLoad = True Then
                    loadQuote()
                Else
                    Throw New System.Exception("Attempted to access Quote before calling loadQuote" & " [" & "QUOTE" & "]")
                End If
            End If
            Return _Quote
        End Get
    End Property
    Public ReadOnly Property quoteno_NiceID() As String
        Get
            If quoteno Is Nothing Then Return Nothing
            Return quoteno.ToString()
        End Get
    End Property
    Public Function isloadedQuote() As Boolean
        If _Quote Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadQuote()
        _Quote = Nothing
    End Sub

    ''' <summary>
    ''' Quote counterpart of loadTill; cached=True fetches through LoadCached.
    ''' </summary>
    Public Sub loadQuote(Optional ByVal reload As Boolean = False,
                                                Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set" & " - " & "loadQuote")
            End If
        End If
        If _quoteno Is Nothing Then
            _Quote = Nothing
            Exit Sub
        End If
        If _Quote IsNot Nothing Then
            If reload = False AndAlso ((_Quote Is Nothing OrElse CType(_Quote, melredor.Quote.Quote).__primarykey = _quoteno)) Then Exit Sub
        End If
        If cached Then
            _Quote = ddx.LoadCached(Of melredor.Quote.Quote)(_quoteno)
        Else
            _Quote = ddx.Load(Of melredor.Quote.Quote)(_quoteno)
        End If
    End Sub

    ''' <summary>
    ''' Sets Quote and quoteno together, bypassing PropertyModify and the quote existence check.
    ''' </summary>
    Public Sub setQuote(ByVal ob As melredor.Quote.Quote)
        Dim changed As Boolean
        If isloadedQuote() Then
            If Quote Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Quote = ob

        If ob Is Nothing Then
            _quoteno = Nothing
        Else
            If _quoteno IsNot Nothing AndAlso _quoteno = ob.__primarykey Then
                changed = False
            Else
                _quoteno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then
            PropertyHasChanged("quoteno")
        End If
    End Sub

    ''' <summary>
    ''' Key into Qu_Sales_Order, normalised and checked like the other keys.
    ''' </summary>
    Private _salesorderno? As Integer
    <DataMember()>
    Public Overridable Property salesorderno As Integer?
        Get
            Return _salesorderno
        End Get
        Set(ByVal Value As Integer?)
            If Value = 0 Then Value = Nothing
            Dim changed As Boolean = False
            Value = PropertyModify("salesorderno", Value)
            If Value Is Nothing Then
                If _salesorderno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_salesorderno) Then changed = True
            End If

            If changed Then
                ' A missing sales order throws here, so the cache and the key keep their old
                ' values.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then If _ddx.Exists(Of Qu_Sales_Order)(Value) = False Then Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                _Salesorder = Nothing
                _salesorderno = Value
                PropertyHasChanged("salesorderno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sales order object, excluded from serialisation and loaded on demand from salesorderno.
    ''' </summary>
    <IgnoreDataMemberAttribute()>
    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Salesorder As Qu_Sales_Order
        Get
            If _salesorderno Is Nothing Then Return Nothing
            If _Salesorder Is Nothing Then
                If __AutoLoad = True Then
                    ' Requests a plain load, with no forced reload and no cached lookup.
                    loadSalesorder(False, False)
                Else
                    Throw New System.Exception("Attempted to access Salesorder before calling loadSalesorder" & " [" & "QU_SALES_ORDER" & "]")
                End If
            End If
            Return _Salesorder
        End Get
    End Property
    ''' <summary>
    ''' Text form of salesorderno, or Nothing when no sales order is linked.
    ''' </summary>
    Public ReadOnly Property salesorderno_NiceID() As String
        Get
            If salesorderno Is Nothing Then Return Nothing
            Return salesorderno.ToString()
        End Get
    End Property


    ''' <summary>
    ''' Reports only whether the sales order cache is filled.
    ''' </summary>
    Public Function isloadedSalesorder() As Boolean
        If _Salesorder Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

End Class

End Namespace
