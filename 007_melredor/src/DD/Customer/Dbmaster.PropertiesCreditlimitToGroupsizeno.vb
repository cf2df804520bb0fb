' Holds a run of Dbmaster's stored fields, from credit limit through group size, and the related
' records that several of them point to. Every setter follows one path: it normalises the input,
' passes it through PropertyModify, compares the result with the stored value, and calls
' PropertyHasChanged only when the value really differs. Normalising means clamping decimals to a
' precision and scale, cutting strings to a maximum length, or turning a key of 0 into Nothing.
' Each nullable key has a matching object field that is cleared when the key changes and filled
' from the _ddx context by its load method. The fill happens either when the load method is called
' directly or on first access when __AutoLoad is on. Without __AutoLoad, code must call the load
' method before reading the object property, or the getter throws.
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.DD.Customer
Imports melredor.DD.Common
Imports melredor.DD

Namespace DD.Customer
Partial Public Class Dbmaster
    Inherits DDbase


    <DataMember>
    Public Overridable Property creditlimit As Decimal
        Get
            Return _creditlimit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Clamp to the upper bound for precision 11 and scale 2. This only happens when there
            ' is no context or the context is not loading, so a value read from the database is
            ' kept exactly as read, even if it is out of range.
            If value > Main.MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(11, 2)
                End If
            End If
            ' Same rule for the lower bound. Because of the loading test, an out-of-range stored
            ' value survives a load but is clamped the next time the field is set outside a load.
            If value < Main.MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(11, 2)
                End If
            End If
            ' PropertyModify runs after clamping, so whatever it returns is stored without being
            ' clamped again. Its result is converted with CDec, so it must return something
            ' convertible to Decimal.
            value = CDec(PropertyModify("creditlimit", value))
            ' This is a value comparison, so assigning the same amount again neither stores it nor
            ' raises PropertyHasChanged.
            If _creditlimit <> value Then
                changed = True
            End If
            If changed Then
                _creditlimit = value
                PropertyHasChanged("creditlimit")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property currencyno As System.Nullable(Of Integer)
        Get
            Return _currencyno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A key of 0 is treated as no reference. When value is Nothing, the comparison yields
            ' Nothing, which If treats as False, so Nothing passes through unchanged. Setting 0
            ' while the field is already Nothing therefore ends as no change and no notification.
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = False
            ' The zero check ran before this call, so a 0 returned by PropertyModify is stored as
            ' 0 rather than as Nothing.
            value = CType(PropertyModify("currencyno", value), System.Nullable(Of Integer))
            ' Nothing over Nothing is no change and Nothing over a value is a change; otherwise
            ' Equals compares the new value with the stored nullable, so 7 over Nothing also
            ' counts as a change.
            If Not value.HasValue Then
                If _currencyno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_currencyno) Then
                changed = True
            End If
            If changed Then
                ' The existence check runs only when a context is attached, the new key has a
                ' value, the context is not loading and __checkForeignExists is on. It throws
                ' before any field is touched, so a failed check leaves both the key and the
                ' loaded object as they were.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Currency)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Dropping the loaded object keeps it from pointing at the old key; the next
                ' Currency read reloads it or throws, depending on __AutoLoad.
                _Currency = Nothing
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives the related currency record for currencyno. It is marked to be skipped by both data
    ''' contract and JSON serialisation, so only the key travels.
    ''' </summary>
    <IgnoreDataMember>
    <JsonIgnore>
    <Browsable(True)>
    Public Overridable ReadOnly Property Currency As Global.melredor.Common.C_Currency
        Get
            ' With no key there is nothing to load, so this returns Nothing even when __AutoLoad
            ' is off.
            If Not _currencyno.HasValue Then
                Return Nothing
            End If
            If _Currency Is Nothing Then
                If __AutoLoad Then
                    ' With no context, loadCurrency returns quietly under __AutoLoad, so this
                    ' getter can still return Nothing while a key is set.
                    loadCurrency(False, False)
                Else
                    Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                End If
            End If
            Return _Currency
        End Get
    End Property

    ''' <summary>
    ''' Gives the key as text, or Nothing when unset; it reads through the public property, so an
    ''' override of currencyno is honoured.
    ''' </summary>
    Public ReadOnly Property currencyno_NiceID As String
        Get
            If Not currencyno.HasValue Then
                Return Nothing
            End If
            Return currencyno.ToString()
        End Get
    End Property

    Public Function isloadedCurrency() As Boolean
        If _Currency Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only the object is dropped and currencyno keeps its value, so the next read of Currency
    ''' loads again or throws.
    ''' </summary>
    Public Sub unloadCurrency()
        _Currency = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh fetch even when an object is held; cached chooses the context's
    ''' LoadCached instead of Load.
    ''' </summary>
    Public Sub loadCurrency(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim context As MelreDorContext = _ddx
        ' A missing context is tolerated only under __AutoLoad, where the getter relies on this
        ' quiet return; an explicit call without a context and without __AutoLoad throws.
        If context Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadCurrency")
        End If
        ' Clearing the object when there is no key keeps the object and the key consistent.
        If Not _currencyno.HasValue Then
            _Currency = Nothing
        Else
            ' A fetch happens when nothing is held, when reload is asked for, or when the held
            ' object's __primarykey no longer matches currencyno. Example: an object with key 3 is
            ' held, then the key is changed without going through the property setter; the
            ' mismatch triggers a fetch for the new key.
            If _Currency Is Nothing OrElse reload OrElse (_Currency IsNot Nothing AndAlso _Currency.__primarykey <> _currencyno) Then
                If cached Then
                    _Currency = context.LoadCached(Of Global.melredor.Common.C_Currency)(_currencyno)
                Else
                    _Currency = context.Load(Of Global.melredor.Common.C_Currency)(_currencyno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and the key together, bypassing PropertyModify and the existence check;
    ''' PropertyHasChanged is reported under the key's name, "currencyno".
    ''' </summary>
    Public Sub setCurrency(ob As Global.melredor.Common.C_Currency)
        Dim changed As Boolean
        ' First pass at changed: if an object is already held, it counts only when ob is a
        ' different instance; if nothing is held, any call counts as a change.
        If isloadedCurrency() Then
            ' Currency cannot trigger a load here because isloadedCurrency has just confirmed
            ' _Currency is set.
            If Currency IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Currency = ob
        ' Passing Nothing clears the key. If no object was held, this still notifies, even when
        ' the key was already Nothing.
        If ob Is Nothing Then
            _currencyno = Nothing
        ElseIf _currencyno.HasValue AndAlso _currencyno = ob.__primarykey Then
            changed = False
        Else
            ' The object's __primarykey is converted to Integer to fit the key field; a value
            ' outside the Integer range makes Convert.ToInt32 throw after _Currency has already
            ' been replaced.
            _currencyno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("currencyno")
        End If
    End Sub

    ''' <summary>
    ''' The date properties that follow share one pattern: no range or length limit, only
    ''' PropertyModify and a value comparison that treats Nothing over Nothing as no change.
    ''' </summary>
    <DataMember>
    Public Overridable Property dateaccopen As System.Nullable(Of Date)
        Get
            Return _dateaccopen
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            ' Whatever PropertyModify returns is cast back to a nullable Date, so it must return a
            ' Date or Nothing.
            value = CType(PropertyModify("dateaccopen", value), System.Nullable(Of Date))
            If Not value.HasValue Then
                If _dateaccopen.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dateaccopen) Then
                changed = True
            End If
            If changed Then
                _dateaccopen = value
                PropertyHasChanged("dateaccopen")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as dateaccopen; Equals on the nullable compares the full date and time, so a
    ''' different time of day counts as a change.
    ''' </summary>
    <DataMember>
    Public Overridable Property datelastbuy As System.Nullable(Of Date)
        Get
            Return _datelastbuy
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            value = CType(PropertyModify("datelastbuy", value), System.Nullable(Of Date))
            If Not value.HasValue Then
                If _datelastbuy.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datelastbuy) Then
                changed = True
            End If
            If changed Then
                _datelastbuy = value
                PropertyHasChanged("datelastbuy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same change rule as the other dates; setting Nothing over a stored date clears it and
    ''' notifies.
    ''' </summary>
    <DataMember>
    Public Overridable Property datelastpayment As System.Nullable(Of Date)
        Get
            Return _datelastpayment
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            value = CType(PropertyModify("datelastpayment", value), System.Nullable(Of Date))
            If Not value.HasValue Then
                If _datelastpayment.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datelastpayment) Then
                changed = True
            End If
            If changed Then
                _datelastpayment = value
                PropertyHasChanged("datelastpayment")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the other dates, with no check of the value against the other date fields.
    ''' </summary>
    <DataMember>
    Public Overridable Property datelastvisit As System.Nullable(Of Date)
        Get
            Return _datelastvisit
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            value = CType(PropertyModify("datelastvisit", value), System.Nullable(Of Date))
            If Not value.HasValue Then
                If _datelastvisit.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datelastvisit) Then
                changed = True
            End If
            If changed Then
                _datelastvisit = value
                PropertyHasChanged("datelastvisit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field limited to 20 characters before PropertyModify sees it.
    ''' </summary>
    <DataMember>
    Public Overridable Property dbcode As String
        Get
            Return _dbcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Longer input is cut to its first 20 characters; a 25-character code keeps characters
            ' 1 to 20 and loses the last five.
            If value IsNot Nothing AndAlso value.Length > 20 Then
                value = value.Substring(0, 20)
                ' Truncation marks the value as changed on its own, so PropertyHasChanged is
                ' raised even when the cut text equals the stored text.
                changed = True
            End If
            value = CStr(PropertyModify("dbcode", value))
            ' Strings compare with ordinal Equals, so a change of case alone counts as a change;
            ' Nothing and an empty string are treated as different values.
            If value Is Nothing Then
                If _dbcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dbcode) Then
                changed = True
            End If
            If changed Then
                _dbcode = value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain Integer, so 0 is kept as a real value, unlike the nullable keys, and no existence
    ''' check is made.
    ''' </summary>
    <DataMember>
    Public Overridable Property discountno As Integer
        Get
            Return _discountno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = CInt(PropertyModify("discountno", value))
            If _discountno <> value Then
                changed = True
            End If
            If changed Then
                _discountno = value
                PropertyHasChanged("discountno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clamped to the bounds for precision 5 and scale 2, with the same exemption while the context
    ''' is loading as creditlimit.
    ''' </summary>
    <DataMember>
    Public Overridable Property discountrate As Decimal
        Get
            Return _discountrate
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If value > Main.MaxValuePrecisionScale(5, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(5, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(5, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(5, 2)
                End If
            End If
            ' As with creditlimit, a value returned by PropertyModify is not clamped again.
            value = CDec(PropertyModify("discountrate", value))
            If _discountrate <> value Then
                changed = True
            End If
            If changed Then
                _discountrate = value
                PropertyHasChanged("discountrate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Limited to 25 characters; as with dbcode, cutting long input forces a notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property fax As String
        Get
            Return _fax
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 25 Then
                value = value.Substring(0, 25)
                changed = True
            End If
            value = CStr(PropertyModify("fax", value))
            If value Is Nothing Then
                If _fax IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_fax) Then
                changed = True
            End If
            If changed Then
                _fax = value
                PropertyHasChanged("fax")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Limited to 35 characters; a 40-character name keeps its first 35 and always notifies.
    ''' </summary>
    <DataMember>
    Public Overridable Property firstname As String
        Get
            Return _firstname
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 35 Then
                value = value.Substring(0, 35)
                changed = True
            End If
            value = CStr(PropertyModify("firstname", value))
            If value Is Nothing Then
                If _firstname IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_firstname) Then
                changed = True
            End If
            If changed Then
                _firstname = value
                PropertyHasChanged("firstname")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain Integer like discountno, with no zero mapping and no existence check.
    ''' </summary>
    <DataMember>
    Public Overridable Property forecastno As Integer
        Get
            Return _forecastno
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = CInt(PropertyModify("forecastno", value))
            If _forecastno <> value Then
                changed = True
            End If
            If changed Then
                _forecastno = value
                PropertyHasChanged("forecastno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key with the same rules as currencyno: 0 becomes Nothing, and the existence check
    ''' runs before anything is stored.
    ''' </summary>
    <DataMember>
    Public Overridable Property freightmethodsno As System.Nullable(Of Integer)
        Get
            Return _freightmethodsno
        End Get
        Set(value As System.Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = False
            value = CType(PropertyModify("freightmethodsno", value), System.Nullable(Of Integer))
            If Not value.HasValue Then
                If _freightmethodsno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_freightmethodsno) Then
                changed = True
            End If
            If changed Then
                ' Throws DatabaseNotFoundException when the record is absent; the old key and
                ' loaded object stay in place.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Freightmethods)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_FREIGHTMETHODS #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Drop the loaded record so it never refers to a key other than freightmethodsno.
                _Freightmethods = Nothing
                _freightmethodsno = value
                PropertyHasChanged("freightmethodsno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy accessor for freightmethodsno; it loads on demand only under __AutoLoad, and otherwise
    ''' throws until loadFreightmethods has been called.
    ''' </summary>
    <Browsable(True)>
    <IgnoreDataMember>
    <JsonIgnore>
    Public Overridable ReadOnly Property Freightmethods As Global.melredor.Common.C_Freightmethods
        Get
            If Not _freightmethodsno.HasValue Then
                Return Nothing
            End If
            If _Freightmethods Is Nothing Then
                ' May still return Nothing with a key set if no context is attached, since the
                ' load then returns without fetching.
                If __AutoLoad Then
                    loadFreightmethods(False, False)
                Else
                    Throw New Exception("Attempted to access Freightmethods before calling loadFreightmethods [C_FREIGHTMETHODS]")
                End If
            End If
            Return _Freightmethods
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing when the key is unset.
    ''' </summary>
    Public ReadOnly Property freightmethodsno_NiceID As String
        Get
            If Not freightmethodsno.HasValue Then
                Return Nothing
            End If
            Return freightmethodsno.ToString()
        End Get
    End Property

    Public Function isloadedFreightmethods() As Boolean
        If _Freightmethods Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadFreightmethods()
        _Freightmethods = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadCurrency: the context check comes first, then no key clears the object,
    ''' then a fetch on missing object, reload, or key mismatch.
    ''' </summary>
    Public Sub loadFreightmethods(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim context As MelreDorContext = _ddx
        If context Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadFreightmethods")
        End If
        If Not _freightmethodsno.HasValue Then
            _Freightmethods = Nothing
        Else
            ' A held object whose __primarykey differs from freightmethodsno is fetched again,
            ' which keeps object and key in step.
            If _Freightmethods Is Nothing OrElse reload OrElse (_Freightmethods IsNot Nothing AndAlso _Freightmethods.__primarykey <> _freightmethodsno) Then
                If cached Then
                    _Freightmethods = context.LoadCached(Of Global.melredor.Common.C_Freightmethods)(_freightmethodsno)
                Else
                    _Freightmethods = context.Load(Of Global.melredor.Common.C_Freightmethods)(_freightmethodsno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns object and key together without PropertyModify or the existence check, and notifies
    ''' under "freightmethodsno".
    ''' </summary>
    Public Sub setFreightmethods(ob As Global.melredor.Common.C_Freightmethods)
        Dim changed As Boolean
        If isloadedFreightmethods() Then
            If Freightmethods IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Freightmethods = ob
        If ob Is Nothing Then
            _freightmethodsno = Nothing
        ElseIf _freightmethodsno.HasValue AndAlso _freightmethodsno = ob.__primarykey Then
            changed = False
        Else
            _freightmethodsno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("freightmethodsno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable key to a group differentiation record, following the same zero-to-Nothing and
    ''' existence-check rules as the other keys.
    ''' </summary>
    <DataMember>
    Public Overridable Property groupdifno As System.Nullable(Of Integer)
        Get
            Return _groupdifno
        End Get
        Set(value As System.Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = False
            value = CType(PropertyModify("groupdifno", value), System.Nullable(Of Integer))
            If Not value.HasValue Then
                If _groupdifno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_groupdifno) Then
                changed = True
            End If
            If changed Then
                ' Existence is checked only outside loading and with __checkForeignExists on; an
                ' absent record throws before any state changes.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbgroupdifferentiation)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBGROUPDIFFERENTIATION #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Clear the held Groupdif so the next access reflects the new key.
                _Groupdif = Nothing
                _groupdifno = value
                PropertyHasChanged("groupdifno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy accessor for groupdifno; without __AutoLoad and without a prior loadGroupdif it throws.
    ''' </summary>
    <JsonIgnore>
    <IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Groupdif As Global.melredor.Customer.Dbgroupdifferentiation
        Get
            If Not _groupdifno.HasValue Then
                Return Nothing
            End If
            If _Groupdif Is Nothing Then
                If __AutoLoad Then
                    loadGroupdif(False, False)
                Else
                    Throw New Exception("Attempted to access Groupdif before calling loadGroupdif [DBGROUPDIFFERENTIATION]")
                End If
            End If
            Return _Groupdif
        End Get
    End Property

    Public ReadOnly Property groupdifno_NiceID As String
        Get
            If Not groupdifno.HasValue Then
                Return Nothing
            End If
            Return groupdifno.ToString()
        End Get
    End Property

    Public Function isloadedGroupdif() As Boolean
        If _Groupdif Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops only the object; groupdifno is left unchanged.
    ''' </summary>
    Public Sub unloadGroupdif()
        _Groupdif = Nothing
    End Sub

    ''' <summary>
    ''' Requires a context unless __AutoLoad is on, in which case a missing context is a silent
    ''' no-op.
    ''' </summary>
    Public Sub loadGroupdif(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim context As MelreDorContext = _ddx
        If context Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadGroupdif")
        End If
        If Not _groupdifno.HasValue Then
            _Groupdif = Nothing
        Else
            ' Fetches when nothing is held, on reload, or when the held object's key differs from
            ' groupdifno.
            If _Groupdif Is Nothing OrElse reload OrElse (_Groupdif IsNot Nothing AndAlso _Groupdif.__primarykey <> _groupdifno) Then
                If cached Then
                    _Groupdif = context.LoadCached(Of Global.melredor.Customer.Dbgroupdifferentiation)(_groupdifno)
                Else
                    _Groupdif = context.Load(Of Global.melredor.Customer.Dbgroupdifferentiation)(_groupdifno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting Nothing clears groupdifno; a different object takes its __primarykey as the new key
    ''' and notifies under "groupdifno".
    ''' </summary>
    Public Sub setGroupdif(ob As Global.melredor.Customer.Dbgroupdifferentiation)
        Dim changed As Boolean
        If isloadedGroupdif() Then
            If Groupdif IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Groupdif = ob
        If ob Is Nothing Then
            _groupdifno = Nothing
        ElseIf _groupdifno.HasValue AndAlso _groupdifno = ob.__primarykey Then
            changed = False
        Else
            _groupdifno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("groupdifno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable key to a group record; 0 is stored as Nothing, and a non-zero key is checked
    ''' against the database when checks apply.
    ''' </summary>
    <DataMember>
    Public Overridable Property groupno As System.Nullable(Of Integer)
        Get
            Return _groupno
        End Get
        Set(value As System.Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = False
            value = CType(PropertyModify("groupno", value), System.Nullable(Of Integer))
            If Not value.HasValue Then
                If _groupno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_groupno) Then
                changed = True
            End If
            If changed Then
                ' The message names the referenced table and the key, so a failed assignment
                ' reports which group number was missing.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbgroups)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBGROUPS #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Forget the loaded Group because it belongs to the previous key.
                _Group = Nothing
                _groupno = value
                PropertyHasChanged("groupno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy accessor for groupno, excluded from both serialisers; it returns Nothing when the key
    ''' is unset.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore>
    <IgnoreDataMember>
    Public Overridable ReadOnly Property Group As Global.melredor.Customer.Dbgroups
        Get
            If Not _groupno.HasValue Then
                Return Nothing
            End If
            If _Group Is Nothing Then
                If __AutoLoad Then
                    loadGroup(False, False)
                Else
                    Throw New Exception("Attempted to access Group before calling loadGroup [DBGROUPS]")
                End If
            End If
            Return _Group
        End Get
    End Property

    Public ReadOnly Property groupno_NiceID As String
        Get
            If Not groupno.HasValue Then
                Return Nothing
            End If
            Return groupno.ToString()
        End Get
    End Property

    Public Function isloadedGroup() As Boolean
        If _Group Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadGroup()
        _Group = Nothing
    End Sub

    ''' <summary>
    ''' Same load rules as the other relations; cached switches to LoadCached.
    ''' </summary>
    Public Sub loadGroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim context As MelreDorContext = _ddx
        If context Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadGroup")
        End If
        If Not _groupno.HasValue Then
            _Group = Nothing
        Else
            ' A key mismatch triggers a fresh fetch even without reload, so a Group loaded for an
            ' older key is never returned by this path.
            If _Group Is Nothing OrElse reload OrElse (_Group IsNot Nothing AndAlso _Group.__primarykey <> _groupno) Then
                If cached Then
                    _Group = context.LoadCached(Of Global.melredor.Customer.Dbgroups)(_groupno)
                Else
                    _Group = context.Load(Of Global.melredor.Customer.Dbgroups)(_groupno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links an object directly; a matching key suppresses the notification while still storing the
    ''' passed instance.
    ''' </summary>
    Public Sub setGroup(ob As Global.melredor.Customer.Dbgroups)
        Dim changed As Boolean
        If isloadedGroup() Then
            If Group IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Group = ob
        If ob Is Nothing Then
            _groupno = Nothing
        ElseIf _groupno.HasValue AndAlso _groupno = ob.__primarykey Then
            changed = False
        Else
            _groupno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then
            PropertyHasChanged("groupno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable key to a group size record, with the same zero mapping, PropertyModify call and
    ''' existence check as the other keys.
    ''' </summary>
    <DataMember>
    Public Overridable Property groupsizeno As System.Nullable(Of Integer)
        Get
            Return _groupsizeno
        End Get
        Set(value As System.Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim changed As Boolean = False
            value = CType(PropertyModify("groupsizeno", value), System.Nullable(Of Integer))
            If Not value.HasValue Then
                If _groupsizeno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_groupsizeno) Then
                changed = True
            End If
            If changed Then
                ' Skipped while the context is loading, so records read from the database are not
                ' checked against DBGROUPSIZE.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbgroupsize)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBGROUPSIZE #{0} Does Not Exist In Database [Dbmaster]", value))
                End If
                ' Clearing the held object makes the next Groupsize read go through loadGroupsize.
                _Groupsize = Nothing
                _groupsizeno = value
                PropertyHasChanged("groupsizeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy accessor for groupsizeno; it calls loadGroupsize under __AutoLoad and otherwise throws
    ''' if nothing is loaded.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore>
    <IgnoreDataMember>
    Public Overridable ReadOnly Property Groupsize As Global.melredor.Customer.Dbgroupsize
        Get
            If Not _groupsizeno.HasValue Then
                Return Nothing
            End If
            If _Groupsize Is Nothing Then
                If __AutoLoad Then
                    ' Both arguments are False: no forced reload and no cached lookup.
                    loadGroupsize(False, False)
                Else
                    Throw New Exception("Attempted to access Groupsize before calling loadGroupsize [DBGROUPSIZE]")
                End If
            End If
            Return _Groupsize
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing when groupsizeno is unset.
    ''' </summary>
    Public ReadOnly Property groupsizeno_NiceID As String
        Get
            If Not groupsizeno.HasValue Then
                Return Nothing
            End If
            Return groupsizeno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is held, not whether it matches groupsizeno.
    ''' </summary>
    Public Function isloadedGroupsize() As Boolean
        If _Groupsize Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops the held object and leaves groupsizeno as it is.
    ''' </summary>
    Public Sub unloadGroupsize()
        _Groupsize = Nothing
    End Sub
End Class
End Namespace
