' Represents one row of the GL_CASH_JOURNAL_DETAIL table as a change-tracked entity on DDbase,
' with amounts, texts, a date and four foreign keys to an audit trail, a GL account, a cash
' journal and a VAT type. The public setters pass each value through PropertyModify and clamp
' decimals or cut strings to their column sizes. They check a new foreign key against the shared
' _ddx context and call PropertyHasChanged only when the stored value really differs. Each foreign
' key has a cached object: the key setter clears it, loadX fills it from _ddx, setX assigns object
' and key together, and the read-only navigation property loads on demand or throws. Rows enter
' through _FromSQLReader or _FromDictionary and leave through _ToDictionary, and all three work on
' backing fields directly.
Imports melredor.Common
Imports System.ComponentModel

Namespace DD.GL
''' <summary>
''' The reader and dictionary methods use the key "vattype" for the vattypeno property, so any
''' dictionary or column map handed to them must use that spelling rather than the property name.
''' </summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Gl_Cash_Journal_Detail
    Inherits DDbase
    ''' <summary>
    ''' Cached related objects, one per foreign key. Each stays Nothing until its loadX or setX call
    ''' fills it, and the matching key setter resets it to Nothing whenever it stores a new key.
    ''' </summary>
    Private _Audit As C_Audit_Trail = Nothing
    Private _Glacc As melredor.GL.Glaccount = Nothing
    Private _Journal As melredor.GL.Gl_Cash_Journal = Nothing
    Private _Vattype As C_Vattable = Nothing
    ''' <summary>
    ''' Marked IgnoreDataMember because the table name is fixed for the type and is not row data to
    ''' serialize.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "GL_CASH_JOURNAL_DETAIL"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return journaldetailno
        End Get
        Set(value As Object)
            journaldetailno = value
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Same spelling as the "journaldetailno" keys read and written by _FromDictionary,
            ' _ToDictionary and _FromSQLReader.
            Return "journaldetailno"
        End Get
    End Property
    ''' <summary>
    ''' Text form of the key. Unlike the NiceID properties of the nullable keys, it never returns
    ''' Nothing, so a default key of 0 gives "0".
    ''' </summary>
    Public ReadOnly Property journaldetailno_NiceID() As String
        Get
            Return journaldetailno.ToString
        End Get
    End Property
    Private _journaldetailno As Int32
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property journaldetailno() As Int32
        Get
            Return _journaldetailno
        End Get
        Set(ByVal value As Int32)
            ' handled records whether the value really changes. Setting the same number again
            ' stores nothing and raises no PropertyHasChanged; every setter below follows this
            ' pattern.
            Dim handled As Boolean = False
            ' PropertyModify sees the incoming value first, and its return value, not the
            ' argument, is what gets compared and stored. The same holds in every setter that
            ' follows.
            value = PropertyModify("journaldetailno", value)
            If _journaldetailno <> value Then
                handled = True
            End If
            If handled Then
                _journaldetailno = value
            
                PropertyHasChanged("journaldetailno")
            End If
        End Set
    End Property
    Private _auditno As Integer?
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno() As Integer?
        Get
            Return _auditno
        End Get
        Set(ByVal value As Integer?)
            ' A 0 argument becomes Nothing before PropertyModify runs, so 0 and Nothing both mean
            ' no audit link here.
            If value = 0 Then value = Nothing
            Dim handled As Boolean = False
            value = PropertyModify("auditno", value)
            ' handled becomes True when Nothing replaces a key or a key differs from the stored
            ' one. For example, stored 5 with value 5 leaves it False, while stored Nothing with
            ' value 5 sets it True.
            If value Is Nothing Then
                If _auditno IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_auditno) Then handled = True
            End If
            If handled Then
                ' The existence check runs only when a context is attached, the new value has a
                ' key, the context is not _loading and __checkForeignExists is set. A missing
                ' C_AUDIT_TRAIL row throws before any field changes, so the old key and cached
                ' object stay as they were.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Audit_Trail)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Gl_Cash_Journal_Detail]", value))
                End If
                ' Drops the cached audit object so the next Audit read fetches the row for the new
                ' key instead of returning the object for the old one.
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' With a key but no cached object, reading this calls loadAudit when __AutoLoad is set and
    ''' otherwise throws. If __AutoLoad is set but no _ddx is attached, loadAudit returns quietly
    ''' and this property yields Nothing even though auditno has a value.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Audit() As C_Audit_Trail
        Get
            If Not _auditno.HasValue Then Return Nothing
            If _Audit Is Nothing Then
                If __AutoLoad Then
                    Call loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when there is no audit key, so callers can tell a missing link apart from a
    ''' key's text.
    ''' </summary>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached. It does not compare the cached object's key with
    ''' auditno.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Clears the cache but keeps auditno, so the next Audit read loads again, or throws when
    ''' __AutoLoad is off.
    ''' </summary>
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when the cached object already has the current key, and
    ''' cached chooses ddx.LoadCached over ddx.Load.
    ''' </summary>
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        ' Without a context, an entity with __AutoLoad set returns silently so lazy reads yield
        ' Nothing. Without __AutoLoad, an explicit call throws instead.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadAudit")
        End If
        If _auditno.HasValue = False Then
            _Audit = Nothing
            Return
        End If
        ' Skips the fetch only when an object is cached, reload is False and that object's
        ' __primarykey equals _auditno. A cached object for a different key, for example one left
        ' over after _FromSQLReader changed the key, gets replaced.
        If _Audit IsNot Nothing AndAlso Not reload AndAlso (_Audit Is Nothing OrElse Not _Audit.__primarykey <> _auditno) Then Return
        If cached Then
            _Audit = ddx.LoadCached(Of C_Audit_Trail)(_auditno)
        Else
            _Audit = ddx.Load(Of C_Audit_Trail)(_auditno)
        End If
    End Sub
    ''' <summary>
    ''' Links an already loaded C_AUDIT_TRAIL object and its key in one step. It writes the backing
    ''' fields directly, so neither PropertyModify nor the auditno setter's existence check runs.
    ''' </summary>
    Public Sub setAudit(ByVal ob As C_Audit_Trail)
        Dim handled As Boolean
        ' First guess at handled: True unless the very same instance is already cached. When ob is
        ' not Nothing, the key comparison below overrides this guess.
        If isloadedAudit() Then
            If Not Me.Audit Is ob Then handled = True Else handled = False
        Else
            handled = True
        End If
        _Audit = ob
        
        ' Passing Nothing clears both object and key. The notification then depends only on the
        ' guess above, so clearing a link that was never loaded raises PropertyHasChanged even if
        ' auditno was already Nothing.
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            ' Example: with auditno 5, an ob whose key is 5 gives handled False and no
            ' notification, even if it is a different instance. An ob with key 7 stores 7 and
            ' notifies. Convert.ToInt32 is needed because __primarykey is typed Object.
            If _auditno.HasValue AndAlso _auditno = ob.__primarykey Then
                handled = False
            Else
                _auditno = Convert.ToInt32(ob.__primarykey)
                handled = True
            End If
        End If

        If handled Then PropertyHasChanged("auditno")
    End Sub
    Private _credit As Decimal
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(ByVal value As Decimal)
            Dim handled As Boolean = False
            ' An out-of-range credit is pulled to the bounds that MaxValuePrecisionScale and
            ' MinValuePrecisionScale give for precision 12, scale 2. While the context is _loading
            ' the value is kept as given, so data being loaded is not altered.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("credit", value)
            If _credit <> value Then
                handled = True
            End If
            If handled Then
                _credit = value
            
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same bounds and loading exception as credit. Debit and credit are independent
    ''' columns, and this class does not keep only one of them nonzero.
    ''' </summary>
    Private _debit As Decimal
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(ByVal value As Decimal)
            Dim handled As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("debit", value)
            If _debit <> value Then
                handled = True
            End If
            If handled Then
                _debit = value
            
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    Private _description As String
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim handled As Boolean = False
            ' Text over 60 characters is cut to its first 60 and handled is forced True. So an
            ' 80-character value whose first 60 characters match the stored text still raises
            ' PropertyHasChanged.
            If value IsNot Nothing Then
                If value.Length > 60 Then
                    value = value.Substring(0, 60)
                    handled = True
                End If
            End If
            ' Truncation happens before PropertyModify, so PropertyModify only ever receives at
            ' most 60 characters here.
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_description) Then handled = True
            End If
            If handled Then
                _description = value
            
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the auditno rules: 0 becomes Nothing, a new key is checked against GLACCOUNT when
    ''' the context allows, and the cached Glacc is dropped so it reloads for the new key.
    ''' </summary>
    Private _glaccno As Integer?
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property glaccno() As Integer?
        Get
            Return _glaccno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing
            Dim handled As Boolean = False
            value = PropertyModify("glaccno", value)
            If value Is Nothing Then
                If _glaccno IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_glaccno) Then handled = True
            End If
            If handled Then
                ' A missing GLACCOUNT throws DatabaseNotFoundException before _glaccno or _Glacc
                ' change.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Cash_Journal_Detail]", value))
                End If
                _Glacc = Nothing
                _glaccno = value
                PropertyHasChanged("glaccno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same lazy-load rule as Audit: it loads when __AutoLoad is set, otherwise it throws if no GL
    ''' account object is cached, and it returns Nothing when glaccno is empty.
    ''' </summary>
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Glacc() As melredor.GL.Glaccount
        Get
            If Not _glaccno.HasValue Then Return Nothing
            If _Glacc Is Nothing Then
                If __AutoLoad Then
                    Call loadGlacc()
                Else
                    Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                End If
            End If
            Return _Glacc
        End Get
    End Property
    Public ReadOnly Property glaccno_NiceID() As String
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
    ''' Same flow as loadAudit. The fetch is skipped only when a GL account with the current
    ''' _glaccno is already cached and reload is False.
    ''' </summary>
    Public Sub loadGlacc(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadGlacc")
        End If
        If _glaccno.HasValue = False Then
            _Glacc = Nothing
            Return
        End If
        If _Glacc IsNot Nothing AndAlso Not reload AndAlso (_Glacc Is Nothing OrElse Not _Glacc.__primarykey <> _glaccno) Then Return
        If cached Then
            _Glacc = ddx.LoadCached(Of melredor.GL.Glaccount)(_glaccno)
        Else
            _Glacc = ddx.Load(Of melredor.GL.Glaccount)(_glaccno)
        End If
    End Sub
    ''' <summary>
    ''' Sets the GL account object and glaccno together without PropertyModify or the existence
    ''' check. It notifies only when the key actually moves, or when a link is cleared.
    ''' </summary>
    Public Sub setGlacc(ByVal ob As melredor.GL.Glaccount)
        Dim handled As Boolean
        If isloadedGlacc() Then
            If Not Me.Glacc Is ob Then handled = True Else handled = False
        Else
            handled = True
        End If
        _Glacc = ob
        
        If ob Is Nothing Then
            _glaccno = Nothing
        Else
            If _glaccno.HasValue AndAlso _glaccno = ob.__primarykey Then
                handled = False
            Else
                _glaccno = Convert.ToInt32(ob.__primarykey)
                handled = True
            End If
        End If

        If handled Then PropertyHasChanged("glaccno")
    End Sub
    ''' <summary>
    ''' Same rules as auditno, checked against GL_CASH_JOURNAL. Setting 0 or Nothing leaves the
    ''' detail row without a journal link.
    ''' </summary>
    Private _journalno As Integer?
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property journalno() As Integer?
        Get
            Return _journalno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing
            Dim handled As Boolean = False
            value = PropertyModify("journalno", value)
            If value Is Nothing Then
                If _journalno IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_journalno) Then handled = True
            End If
            If handled Then
                ' A missing GL_CASH_JOURNAL row throws before _journalno or the cached Journal
                ' change.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Gl_Cash_Journal)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("GL_CASH_JOURNAL #{0} Does Not Exist In Database [Gl_Cash_Journal_Detail]", value))
                End If
                _Journal = Nothing
                _journalno = value
                PropertyHasChanged("journalno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy-loads the parent cash journal under the same __AutoLoad rule as Audit and Glacc.
    ''' </summary>
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Journal() As melredor.GL.Gl_Cash_Journal
        Get
            If Not _journalno.HasValue Then Return Nothing
            If _Journal Is Nothing Then
                If __AutoLoad Then
                    Call loadJournal()
                Else
                    Throw New Exception("Attempted to access Journal before calling loadJournal [GL_CASH_JOURNAL]")
                End If
            End If
            Return _Journal
        End Get
    End Property
    Public ReadOnly Property journalno_NiceID() As String
        Get
            If Not journalno.HasValue Then Return Nothing
            Return journalno.ToString
        End Get
    End Property
    Public Function isloadedJournal() As Boolean
        If _Journal Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadJournal()
        _Journal = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadAudit for the cash journal. Passing reload True refetches even when the
    ''' cached journal already matches _journalno.
    ''' </summary>
    Public Sub loadJournal(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadJournal")
        End If
        If _journalno.HasValue = False Then
            _Journal = Nothing
            Return
        End If
        If _Journal IsNot Nothing AndAlso Not reload AndAlso (_Journal Is Nothing OrElse Not _Journal.__primarykey <> _journalno) Then Return
        If cached Then
            _Journal = ddx.LoadCached(Of melredor.GL.Gl_Cash_Journal)(_journalno)
        Else
            _Journal = ddx.Load(Of melredor.GL.Gl_Cash_Journal)(_journalno)
        End If
    End Sub
    ''' <summary>
    ''' Attaches the detail to a journal object and copies its key. Like the other setX methods, it
    ''' bypasses PropertyModify and the existence check.
    ''' </summary>
    Public Sub setJournal(ByVal ob As melredor.GL.Gl_Cash_Journal)
        Dim handled As Boolean
        If isloadedJournal() Then
            If Not Me.Journal Is ob Then handled = True Else handled = False
        Else
            handled = True
        End If
        _Journal = ob
        
        If ob Is Nothing Then
            _journalno = Nothing
        Else
            If _journalno.HasValue AndAlso _journalno = ob.__primarykey Then
                handled = False
            Else
                _journalno = Convert.ToInt32(ob.__primarykey)
                handled = True
            End If
        End If

        If handled Then PropertyHasChanged("journalno")
    End Sub
    Private _note As String
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(ByVal value As String)
            Dim handled As Boolean = False
            ' Same 60-character cut as description, with the same forced notification when a value
            ' is shortened.
            If value IsNot Nothing Then
                If value.Length > 60 Then
                    value = value.Substring(0, 60)
                    handled = True
                End If
            End If
            value = PropertyModify("note", value)
            If value Is Nothing Then
                If _note IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_note) Then handled = True
            End If
            If handled Then
                _note = value
            
                PropertyHasChanged("note")
            End If
        End Set
    End Property
    ''' <summary>
    ''' No range limit is applied, so any Int32 reaches PropertyModify unchanged.
    ''' </summary>
    Private _quantity1 As Int32
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property quantity1() As Int32
        Get
            Return _quantity1
        End Get
        Set(ByVal value As Int32)
            Dim handled As Boolean = False
            value = PropertyModify("quantity1", value)
            If _quantity1 <> value Then
                handled = True
            End If
            If handled Then
                _quantity1 = value
            
                PropertyHasChanged("quantity1")
            End If
        End Set
    End Property
    Private _quantity2 As Decimal
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property quantity2() As Decimal
        Get
            Return _quantity2
        End Get
        Set(ByVal value As Decimal)
            Dim handled As Boolean = False
            ' Bounds come from precision 6, scale 4, so this column allows four decimal places. As
            ' with the amounts, clamping is skipped while the context is _loading.
            If value > MaxValuePrecisionScale(6, 4) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(6, 4)
                End If
            End If
            If value < MinValuePrecisionScale(6, 4) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(6, 4)
                End If
            End If
            value = PropertyModify("quantity2", value)
            If _quantity2 <> value Then
                handled = True
            End If
            If handled Then
                _quantity2 = value
            
                PropertyHasChanged("quantity2")
            End If
        End Set
    End Property
    Private _reference As String
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal value As String)
            Dim handled As Boolean = False
            If value IsNot Nothing Then
                ' reference is limited to 40 characters, not 60. A longer value is cut to its
                ' first 40 and always counts as a change.
                If value.Length > 40 Then
                    value = value.Substring(0, 40)
                    handled = True
                End If
            End If
            value = PropertyModify("reference", value)
            If value Is Nothing Then
                If _reference IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_reference) Then handled = True
            End If
            If handled Then
                _reference = value
            
                PropertyHasChanged("reference")
            End If
        End Set
    End Property
    Private _sequenceno As Int32
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property sequenceno() As Int32
        Get
            Return _sequenceno
        End Get
        Set(ByVal value As Int32)
            ' Plain Int32 with no range check. Ordering by sequenceno is not enforced here.
            Dim handled As Boolean = False
            value = PropertyModify("sequenceno", value)
            If _sequenceno <> value Then
                handled = True
            End If
            If handled Then
                _sequenceno = value
            
                PropertyHasChanged("sequenceno")
            End If
        End Set
    End Property
    Private _transdate As Date?
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property transdate() As Date?
        Get
            Return _transdate
        End Get
        Set(ByVal value As Date?)
            Dim handled As Boolean = False
            value = PropertyModify("transdate", value)
            If value Is Nothing Then
                If _transdate IsNot Nothing Then handled = True
            Else
                ' Dates are compared with Equals, which compares ticks, so a value that differs
                ' only in time of day still counts as a change.
                If Not value.Equals(_transdate) Then handled = True
            End If
            If handled Then
                _transdate = value
            
                PropertyHasChanged("transdate")
            End If
        End Set
    End Property
    Private _vatamount As Decimal
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property vatamount() As Decimal
        Get
            Return _vatamount
        End Get
        Set(ByVal value As Decimal)
            Dim handled As Boolean = False
            ' Bounds come from precision 11, scale 2, one digit fewer than credit and debit, with
            ' the same loading exception.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("vatamount", value)
            If _vatamount <> value Then
                handled = True
            End If
            If handled Then
                _vatamount = value
            
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same rules as auditno, checked against C_VATTABLE. In dictionaries and reader column maps
    ''' this value appears under "vattype".
    ''' </summary>
    Private _vattypeno As Integer?
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property vattypeno() As Integer?
        Get
            Return _vattypeno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing
            Dim handled As Boolean = False
            value = PropertyModify("vattypeno", value)
            If value Is Nothing Then
                If _vattypeno IsNot Nothing Then handled = True
            Else
                If Not value.Equals(_vattypeno) Then handled = True
            End If
            If handled Then
                ' A missing C_VATTABLE row throws before _vattypeno or the cached Vattype change.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Vattable)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Gl_Cash_Journal_Detail]", value))
                End If
                _Vattype = Nothing
                _vattypeno = value
                PropertyHasChanged("vattypeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy-loads the VAT type object under the same __AutoLoad rule as the other navigation
    ''' properties.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Vattype() As C_Vattable
        Get
            If Not _vattypeno.HasValue Then Return Nothing
            If _Vattype Is Nothing Then
                If __AutoLoad Then
                    Call loadVattype()
                Else
                    Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
                End If
            End If
            Return _Vattype
        End Get
    End Property
    Public ReadOnly Property vattypeno_NiceID() As String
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
    ''' Same flow as loadAudit for C_VATTABLE, keyed on _vattypeno.
    ''' </summary>
    Public Sub loadVattype(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Return
            End If
            Throw New Exception("_ddx DataContext not set - loadVattype")
        End If
        If _vattypeno.HasValue = False Then
            _Vattype = Nothing
            Return
        End If
        If _Vattype IsNot Nothing AndAlso Not reload AndAlso (_Vattype Is Nothing OrElse Not _Vattype.__primarykey <> _vattypeno) Then Return
        If cached Then
            _Vattype = ddx.LoadCached(Of C_Vattable)(_vattypeno)
        Else
            _Vattype = ddx.Load(Of C_Vattable)(_vattypeno)
        End If
    End Sub
    ''' <summary>
    ''' Sets the VAT type object and _vattypeno together with the same notification rules as
    ''' setAudit.
    ''' </summary>
    Public Sub setVattype(ByVal ob As C_Vattable)
        Dim handled As Boolean
        If isloadedVattype() Then
            If Not Me.Vattype Is ob Then handled = True Else handled = False
        Else
            handled = True
        End If
        _Vattype = ob
        
        If ob Is Nothing Then
            _vattypeno = Nothing
        Else
            If _vattypeno.HasValue AndAlso _vattypeno = ob.__primarykey Then
                handled = False
            Else
                _vattypeno = Convert.ToInt32(ob.__primarykey)
                handled = True
            End If
        End If

        If handled Then PropertyHasChanged("vattypeno")
    End Sub
        ''' <summary>
        ''' Field names and types handed to SanitizeDictionary. Besides the stored columns, it lists
        ''' the navigation names Audit, Glacc, Journal and Vattype typed as Int32?. It has both
        ''' "vattype" and "Vattype", which are distinct keys under the default case-sensitive
        ''' comparer. The capacity of 15 is only an initial size, and the dictionary grows to hold
        ''' all 19 entries.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim flds As New Dictionary(Of String, Type)(15)
        flds.Add("journaldetailno", GetType(Int32))
        flds.Add("auditno", GetType(Int32?))
        flds.Add("Audit", GetType(Int32?))
        flds.Add("credit", GetType(Decimal))
        flds.Add("debit", GetType(Decimal))
        flds.Add("description", GetType(String))
        flds.Add("glaccno", GetType(Int32?))
        flds.Add("Glacc", GetType(Int32?))
        flds.Add("journalno", GetType(Int32?))
        flds.Add("Journal", GetType(Int32?))
        flds.Add("note", GetType(String))
        flds.Add("quantity1", GetType(Int32))
        flds.Add("quantity2", GetType(Decimal))
        flds.Add("reference", GetType(String))
        flds.Add("sequenceno", GetType(Int32))
        flds.Add("transdate", GetType(Date?))
        flds.Add("vatamount", GetType(Decimal))
        flds.Add("vattype", GetType(Int32?))
        flds.Add("Vattype", GetType(Int32?))
        Return flds
    End Function
    ''' <summary>
    ''' Shadows the base member, so calls made through this type pass this entity's _Fields map to
    ''' SanitizeDictionary.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function
    ''' <summary>
    ''' Writes backing fields straight from the dictionary, so no setter rules apply: there is no
    ''' PropertyModify, clamping, truncation, existence check or PropertyHasChanged. A key missing
    ''' from dict leaves its field unchanged. DBNull.Value clears the field, which for Int32 and
    ''' Decimal fields means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' With sanitize True, dict is replaced by the result of _SanitizeDictionary before any key
        ' is read.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        If dict.TryGetValue("journaldetailno", val) Then
            If val Is DBNull.Value Then
                _journaldetailno = Nothing
            Else
                _journaldetailno = CInt(val)
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' Assigned without an explicit conversion, so the value must convert implicitly to
                ' Integer?. A value that cannot convert fails here at run time. The glaccno,
                ' journalno, transdate and vattype branches work the same way.
                _auditno = val
            End If
        End If
        If dict.TryGetValue("credit", val) Then
            If val Is DBNull.Value Then
                _credit = Nothing
            Else
                _credit = CDec(val)
            End If
        End If
        If dict.TryGetValue("debit", val) Then
            If val Is DBNull.Value Then
                _debit = Nothing
            Else
                _debit = CDec(val)
            End If
        End If
        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(val)
            End If
        End If
        If dict.TryGetValue("glaccno", val) Then
            If val Is DBNull.Value Then
                _glaccno = Nothing
            Else
                _glaccno = val
            End If
        End If
        If dict.TryGetValue("journalno", val) Then
            If val Is DBNull.Value Then
                _journalno = Nothing
            Else
                _journalno = val
            End If
        End If
        If dict.TryGetValue("note", val) Then
            If val Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CStr(val)
            End If
        End If
        If dict.TryGetValue("quantity1", val) Then
            If val Is DBNull.Value Then
                _quantity1 = Nothing
            Else
                _quantity1 = CInt(val)
            End If
        End If
        If dict.TryGetValue("quantity2", val) Then
            If val Is DBNull.Value Then
                _quantity2 = Nothing
            Else
                _quantity2 = CDec(val)
            End If
        End If
        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CStr(val)
            End If
        End If
        If dict.TryGetValue("sequenceno", val) Then
            If val Is DBNull.Value Then
                _sequenceno = Nothing
            Else
                _sequenceno = CInt(val)
            End If
        End If
        If dict.TryGetValue("transdate", val) Then
            If val Is DBNull.Value Then
                _transdate = Nothing
            Else
                _transdate = val
            End If
        End If
        If dict.TryGetValue("vatamount", val) Then
            If val Is DBNull.Value Then
                _vatamount = Nothing
            Else
                _vatamount = CDec(val)
            End If
        End If
        ' Read from "vattype", the same key _ToDictionary writes, not from "vattypeno".
        If dict.TryGetValue("vattype", val) Then
            If val Is DBNull.Value Then
                _vattypeno = Nothing
            Else
                _vattypeno = val
            End If
        End If
    End Sub
    ''' <summary>
    ''' Emits the 15 stored columns from the backing fields, without the navigation objects or
    ''' NiceID texts. A nullable field with no value is boxed as Nothing rather than DBNull.Value,
    ''' and in _FromDictionary such entries take the non-DBNull branch.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(15)
        dict.Add("journaldetailno", _journaldetailno)
        dict.Add("auditno", _auditno)
        dict.Add("credit", _credit)
        dict.Add("debit", _debit)
        dict.Add("description", _description)
        dict.Add("glaccno", _glaccno)
        dict.Add("journalno", _journalno)
        dict.Add("note", _note)
        dict.Add("quantity1", _quantity1)
        dict.Add("quantity2", _quantity2)
        dict.Add("reference", _reference)
        dict.Add("sequenceno", _sequenceno)
        dict.Add("transdate", _transdate)
        dict.Add("vatamount", _vatamount)
        ' The VAT type key is written as "vattype" so that _FromDictionary reads it back into
        ' _vattypeno.
        dict.Add("vattype", _vattypeno)
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and a column absent from it leaves its field
    ''' unchanged. Values are read with the typed IDataReader getters, so each column must hold the
    ''' matching type. Like _FromDictionary, this bypasses the setters and their notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Int32 = 0
        If colidx.TryGetValue("journaldetailno", idx) Then
            If reader.IsDBNull(idx) Then
                _journaldetailno = Nothing
            Else
                _journaldetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                ' Foreign keys are stored without an existence check and without clearing the
                ' cached object. A later loadAudit compares keys and refetches when they differ.
                _auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("credit", idx) Then
            If reader.IsDBNull(idx) Then
                _credit = Nothing
            Else
                ' Only the upper bound is applied on read: a stored credit above
                ' MaxValuePrecisionScale(12, 2) comes back as that bound, while a value below the
                ' minimum is kept as stored. Debit, quantity2 and vatamount do the same with their
                ' own precision and scale.
                _credit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("debit", idx) Then
            If reader.IsDBNull(idx) Then
                _debit = Nothing
            Else
                _debit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("glaccno", idx) Then
            If reader.IsDBNull(idx) Then
                _glaccno = Nothing
            Else
                _glaccno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("journalno", idx) Then
            If reader.IsDBNull(idx) Then
                _journalno = Nothing
            Else
                _journalno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("quantity1", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity1 = Nothing
            Else
                _quantity1 = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("quantity2", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity2 = Nothing
            Else
                _quantity2 = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(6, 4))
            End If
        End If
        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("sequenceno", idx) Then
            If reader.IsDBNull(idx) Then
                _sequenceno = Nothing
            Else
                _sequenceno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("transdate", idx) Then
            If reader.IsDBNull(idx) Then
                _transdate = Nothing
            Else
                ' GetDateTime requires a date column. A database NULL leaves transdate as Nothing
                ' rather than a default date.
                _transdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("vatamount", idx) Then
            If reader.IsDBNull(idx) Then
                _vatamount = Nothing
            Else
                _vatamount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("vattype", idx) Then
            If reader.IsDBNull(idx) Then
                _vattypeno = Nothing
            Else
                ' The VAT type ordinal is looked up under "vattype", matching the dictionary key,
                ' and read with GetInt32.
                _vattypeno = reader.GetInt32(idx)
            End If
        End If
    End Sub
End Class
End Namespace
