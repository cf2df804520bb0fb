' Represents one row of the GLACCOUNT table as a change-tracked object, and moves its values
' between property setters, dictionaries and data reader rows. Each setter passes the new value
' through the inherited PropertyModify. It compares the result with the stored field and calls
' PropertyHasChanged only on a real change; string columns are cut to their column width first.
' Four foreign keys each pair an id field with a cached related object. Changing the id clears the
' object, and the loadX methods fill it through the _ddx context. The related-object getter either
' loads on demand when __AutoLoad is set or throws, so callers without auto-loading must call
' loadX first.
Imports melredor.DD.Common
Imports melredor.GL
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.GL

    ''' <summary>
    ''' The master Glaccount Account table  (GLACCOUNT)
    ''' </summary>
    ''' <remarks>Generated from dd_tables</remarks>
    <Serializable()>
    <DataContract()>
    Public Class Glaccount
        Inherits DDbase

        ''' <summary>
        ''' Each column lives in a private field. _FromDictionary and _FromSQLReader write these
        ''' fields directly, so they skip the setters' truncation, zero handling, existence checks
        ''' and change notifications.
        ''' </summary>
        Private _accountno As Integer
        Private _acctypeno As String
        ''' <summary>
        ''' Cached Glacctype for _acctypeno. Nothing means it is not loaded yet or there is no type.
        ''' The acctypeno setter clears it, so the next read fetches the record for the new key.
        ''' </summary>
        Private _Acctype As Global.melredor.GL.Glacctype = Nothing
        Private _allowpost As Boolean
        Private _c_path As String
        Private _description As String
        Private _locked As Boolean
        ''' <summary>
        ''' Nullable because the parent is optional. The property setter turns 0 into Nothing, so
        ''' through the property a parent of 0 is never stored.
        ''' </summary>
        Private _parentaccno As Integer?
        ''' <summary>
        ''' Cached parent Glaccount for _parentaccno, cleared by the parentaccno setter and filled
        ''' by loadParentacc or setParentacc.
        ''' </summary>
        Private _Parentacc As Global.melredor.GL.Glaccount = Nothing
        Private _reconcilable As Boolean
        Private _sorter As Integer
        ''' <summary>
        ''' Nullable VAT key; 0 assigned through the setter becomes Nothing.
        ''' </summary>
        Private _vatdefaultno As Integer?
        ''' <summary>
        ''' Cached C_Vattable for _vatdefaultno, following the same clear-on-change and
        ''' load-on-demand rules as the other related objects.
        ''' </summary>
        Private _Vatdefault As Global.melredor.Common.C_Vattable = Nothing
        Private _accountcode As String
        ''' <summary>
        ''' Nullable security group key; Nothing means no group is recorded, and 0 through the
        ''' setter is stored as Nothing.
        ''' </summary>
        Private _restrict_to_securitygroupno As Integer?
        ''' <summary>
        ''' Cached C_Security_Group for _restrict_to_securitygroupno, cleared when that key changes
        ''' through its setter.
        ''' </summary>
        Private _Restrict_To_Securitygroup As Global.melredor.Common.C_Security_Group = Nothing


        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String
            Get
                ' Table name reported to the inherited DDbase members; it is excluded from data
                ' contract serialization.
                Return "GLACCOUNT"
            End Get
        End Property

        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                ' Exposes accountno as an untyped key, so generic code can read and set the key
                ' without knowing its type.
                Return accountno
            End Get
            Set(value As Object)
                ' Goes through the accountno property rather than the field. The Object is
                ' converted to Integer, so a value that cannot convert throws, and the normal
                ' change notification runs.
                accountno = value
            End Set
        End Property

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Must match the dictionary key and reader column name accountno used by the
                ' loaders below.
                Return "accountno"
            End Get
        End Property

        Public ReadOnly Property accountno_NiceID() As String
            Get
                ' String form of the integer key, for display; it never returns Nothing because
                ' accountno is not nullable.
                Return accountno.ToString
            End Get
        End Property


        ''' <summary>
        ''' The unique reference code for this account (ACCOUNTNO)
        ''' </summary>
        <DataMember()>
        Public Overridable Property accountno() As Integer
            Get
                Return _accountno
            End Get
            Set(ByVal value As Integer)
                ' Assignments that do not change the value are dropped. PropertyModify may rewrite
                ' the value first, and only a result different from _accountno is stored and
                ' announced. Example: assigning 7 when 7 is stored raises nothing.
                Dim changed As Boolean = False
                value = PropertyModify("accountno", value)
                If _accountno <> value Then
                    changed = True
                End If
                If changed Then
                    _accountno = value
                    PropertyHasChanged("accountno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A pointer to GL Account Types (ACCTYPENO)
        ''' </summary>
        ''' <remarks>The "GL Account Type" of this GL Account. The Account type (Customers/Suppliers/VAT etc) determines the code structure of the account</remarks>
        <DataMember()>
        Public Overridable Property acctypeno() As String
            Get
                Return _acctypeno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    ' ACCTYPENO holds at most 25 characters. Longer input is cut and counted as a
                    ' change even when its first 25 characters equal the stored value, so the
                    ' notification still fires in that case.
                    If value.Length > 25 Then
                        value = value.Substring(0, 25)
                        changed = True
                    End If
                End If
                ' PropertyModify runs after truncation, and its result is stored without a second
                ' length check.
                value = PropertyModify("acctypeno", value)
                ' A null new value is tested by reference state, because Equals cannot be called
                ' on Nothing. Replacing Nothing with Nothing is not a change.
                If value Is Nothing Then
                    If _acctypeno IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_acctypeno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    ' The existence check needs an attached context, a non-null key, the context
                    ' not in its loading phase and __checkForeignExists set. It throws before any
                    ' field is touched, so a rejected key leaves both the id and the cached object
                    ' as they were.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.GL.Glacctype)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("GLACCTYPE #{0} Does Not Exist In Database [Glaccount]", value))
                    End If
                    ' The cached type is dropped before the key is replaced, so no later read can
                    ' return the type of the old key.
                    _Acctype = Nothing
                    _acctypeno = value
                    PropertyHasChanged("acctypeno")
                End If
            End Set
        End Property
        <IgnoreDataMember()>
        <Browsable(True)>
        <JsonIgnore()>
        Public Overridable ReadOnly Property Acctype() As Global.melredor.GL.Glacctype
            Get
                ' With no key there is nothing to load, so Nothing is returned without touching
                ' the context or the auto-load flag.
                If _acctypeno Is Nothing Then
                    Return Nothing
                End If
                ' An empty cache is filled on demand only when __AutoLoad is on; otherwise the
                ' read throws. With auto-load on but no context, loadAcctype exits quietly and
                ' this getter returns Nothing.
                If _Acctype Is Nothing Then
                    If __AutoLoad Then
                        loadAcctype()
                    Else
                        Throw New Exception("Attempted to access Acctype before calling loadAcctype [GLACCTYPE]")
                    End If
                End If
                Return _Acctype
            End Get
        End Property

        ''' <summary>
        ''' Display form of the type key; it returns Nothing rather than an empty string when no
        ''' type is set.
        ''' </summary>
        Public ReadOnly Property acctypeno_NiceID() As String
            Get
                If acctypeno Is Nothing Then Return Nothing
                Return acctypeno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether an object is cached. It does not check that the object's key still
        ''' equals _acctypeno.
        ''' </summary>
        Public Function isloadedAcctype() As Boolean
            If _Acctype Is Nothing Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Drops the cached type but keeps the key, so the next Acctype read reloads it or throws,
        ''' depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadAcctype()
            _Acctype = Nothing
        End Sub
        Public Sub loadAcctype(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' Without a context, auto-load mode gives up silently and leaves the cache empty.
            ' Explicit callers get an exception instead, because they asked for a load that cannot
            ' happen.
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadAcctype")
                End If
            End If
            ' A null key clears any cached type, so the cache never holds an object for a missing
            ' key.
            If _acctypeno Is Nothing Then
                _Acctype = Nothing
                Exit Sub
            End If
            ' A fetch happens when nothing is cached, when reload is True, or when the cached
            ' object's key differs from _acctypeno; otherwise the existing object is kept.
            ' Example: a cached type keyed "AB" with _acctypeno "AB" and reload False makes no
            ' database call. The cached flag picks LoadCached over Load.
            If _Acctype Is Nothing OrElse reload OrElse (_Acctype IsNot Nothing AndAlso _Acctype.__primarykey <> _acctypeno) Then
                If cached Then
                    _Acctype = dd.LoadCached(Of Global.melredor.GL.Glacctype)(_acctypeno)
                Else
                    _Acctype = dd.Load(Of Global.melredor.GL.Glacctype)(_acctypeno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the related object and its key together without going through the acctypeno setter.
        ''' No truncation, PropertyModify or existence check is applied to the key taken from ob.
        ''' </summary>
        Public Sub setAcctype(ob As Global.melredor.GL.Glacctype)
            Dim changed As Boolean
            ' First guess at whether anything changed: a different instance from the one cached,
            ' or no cached instance at all, counts as a change.
            If isloadedAcctype() Then
                If Acctype IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Acctype = ob
            ' Passing Nothing clears the key and always notifies, because both an empty cache and
            ' a non-null cached object count as changed above.
            If ob Is Nothing Then
                _acctypeno = Nothing
            Else
                ' The key decides in the end. If it already equals ob's primary key, no
                ' notification fires even though a different instance may have replaced the cached
                ' one.
                If _acctypeno IsNot Nothing AndAlso _acctypeno = ob.__primarykey Then
                    changed = False
                Else
                    ' The primary key is converted to a string to fit the string key field.
                    _acctypeno = Convert.ToString(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("acctypeno")
            End If
        End Sub

        ''' <summary>
        ''' Account can post entries (Indicates that this account can have journal entries applied to it.
        ''' This typically would be untrue for header accounts used to structure the chart to a
        ''' management or statutory reporting set of accounts.) (ALLOWPOST)
        ''' </summary>
        <DataMember()>
        Public Overridable Property allowpost() As Boolean
            Get
                Return _allowpost
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' Same change-only pattern as accountno; a Boolean field has no null case to
                ' handle.
                value = PropertyModify("allowpost", value)
                If _allowpost <> value Then
                    changed = True
                End If
                If changed Then
                    _allowpost = value
                    PropertyHasChanged("allowpost")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text string holding the hierarchy between this account and higher level headings (C_PATH)
        ''' </summary>
        <DataMember()>
        Public Overridable Property c_path() As String
            Get
                Return _c_path
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    ' C_PATH is capped at 255 characters, and a cut value always counts as a
                    ' change.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                ' Like acctypeno, the value from PropertyModify is compared and stored without
                ' being checked for length again.
                value = PropertyModify("c_path", value)
                If value Is Nothing Then
                    If _c_path IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_c_path) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _c_path = value
                    PropertyHasChanged("c_path")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Description of the GL Account (DESCRIPTION)
        ''' </summary>
        ''' <remarks>The name of this GL Account</remarks>
        <DataMember()>
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    ' DESCRIPTION is capped at 255 characters, and a cut value always counts as a
                    ' change, even if the cut text equals what is stored.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                ' Null and non-null values follow the same comparison rules as c_path.
                value = PropertyModify("description", value)
                If value Is Nothing Then
                    If _description IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_description) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Account Is Locked in the System (LOCKED)
        ''' </summary>
        <DataMember()>
        Public Overridable Property locked() As Boolean
            Get
                Return _locked
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' Change-only assignment. Setting locked to its current value raises no
                ' notification.
                value = PropertyModify("locked", value)
                If _locked <> value Then
                    changed = True
                End If
                If changed Then
                    _locked = value
                    PropertyHasChanged("locked")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Parent GL Account (PARENTACCNO)
        ''' </summary>
        ''' <remarks>The next GL Account up in the account reporting structure (not the code structure).</remarks>
        <DataMember()>
        Public Overridable Property parentaccno() As Integer?
            Get
                Return _parentaccno
            End Get
            Set(ByVal value As Integer?)
                ' Zero means no parent and is turned into Nothing before PropertyModify runs.
                ' Example: assigning 0 to an account with no parent compares Nothing with Nothing
                ' and raises nothing.
                If value IsNot Nothing AndAlso value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("parentaccno", value)
                If value Is Nothing Then
                    If _parentaccno IsNot Nothing Then
                        changed = True
                    End If
                Else
                    ' Nullable Equals is true only when both sides hold the same number. A stored
                    ' Nothing against a new value therefore counts as a change.
                    If Not value.Equals(_parentaccno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    ' Checks that the parent row exists in GLACCOUNT itself, under the same
                    ' conditions as the other foreign keys.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Glaccount]", value))
                    End If
                    ' The cached parent is cleared before the key changes, so Parentacc fetches
                    ' the new parent on its next read.
                    _Parentacc = Nothing
                    _parentaccno = value
                    PropertyHasChanged("parentaccno")
                End If
            End Set
        End Property
        <IgnoreDataMember()>
        <JsonIgnore()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Parentacc() As Global.melredor.GL.Glaccount
            Get
                ' No parent key means the getter returns Nothing without loading.
                If _parentaccno Is Nothing Then
                    Return Nothing
                End If
                ' Loads on demand only with __AutoLoad; otherwise callers must call loadParentacc
                ' first or this read throws.
                If _Parentacc Is Nothing Then
                    If __AutoLoad Then
                        loadParentacc()
                    Else
                        Throw New Exception("Attempted to access Parentacc before calling loadParentacc [GLACCOUNT]")
                    End If
                End If
                Return _Parentacc
            End Get
        End Property

        ''' <summary>
        ''' Display form of the parent key, or Nothing for a top-level account.
        ''' </summary>
        Public ReadOnly Property parentaccno_NiceID() As String
            Get
                If parentaccno Is Nothing Then Return Nothing
                Return parentaccno.ToString
            End Get
        End Property

        ''' <summary>
        ''' True whenever a parent object is cached, whether or not its key still matches
        ''' _parentaccno.
        ''' </summary>
        Public Function isloadedParentacc() As Boolean
            If _Parentacc Is Nothing Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Forgets the cached parent but keeps _parentaccno.
        ''' </summary>
        Public Sub unloadParentacc()
            _Parentacc = Nothing
        End Sub
        Public Sub loadParentacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' A missing context is silent in auto-load mode and an error otherwise, as in
            ' loadAcctype.
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadParentacc")
                End If
            End If
            ' A null parent key clears the cache and skips the context call.
            If _parentaccno Is Nothing Then
                _Parentacc = Nothing
                Exit Sub
            End If
            ' Reloads when nothing is cached, when asked to, or when the cached parent's key no
            ' longer equals _parentaccno. Example: cached parent 42 with _parentaccno now 17
            ' triggers a fetch of 17.
            If _Parentacc Is Nothing OrElse reload OrElse (_Parentacc IsNot Nothing AndAlso _Parentacc.__primarykey <> _parentaccno) Then
                If cached Then
                    _Parentacc = dd.LoadCached(Of Global.melredor.GL.Glaccount)(_parentaccno)
                Else
                    _Parentacc = dd.Load(Of Global.melredor.GL.Glaccount)(_parentaccno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Links a parent object and its key directly, bypassing the parentaccno setter's zero
        ''' mapping, PropertyModify and existence check.
        ''' </summary>
        Public Sub setParentacc(ob As Global.melredor.GL.Glaccount)
            Dim changed As Boolean
            If isloadedParentacc() Then
                If Parentacc IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Parentacc = ob
            If ob Is Nothing Then
                _parentaccno = Nothing
            Else
                ' Example: _parentaccno already 42 and ob keyed 42 gives no notification.
                ' _parentaccno Nothing and ob keyed 42 stores 42 and notifies.
                If _parentaccno IsNot Nothing AndAlso _parentaccno = ob.__primarykey Then
                    changed = False
                Else
                    ' The primary key arrives as Object and is converted to Integer, so a
                    ' non-numeric key throws here.
                    _parentaccno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("parentaccno")
            End If
        End Sub

        ''' <summary>
        ''' The account can be reconciled (RECONCILABLE)
        ''' </summary>
        <DataMember()>
        Public Overridable Property reconcilable() As Boolean
            Get
                Return _reconcilable
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' Change-only assignment through PropertyModify, as for the other Boolean columns.
                value = PropertyModify("reconcilable", value)
                If _reconcilable <> value Then
                    changed = True
                End If
                If changed Then
                    _reconcilable = value
                    PropertyHasChanged("reconcilable")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sort Order Of This GL Account (SORTER)
        ''' </summary>
        ''' <remarks>Used when displaying this account amongst other GL Accounts in lookups etc.</remarks>
        <DataMember()>
        Public Overridable Property sorter() As Integer
            Get
                Return _sorter
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Sort position is a plain Integer, and any value, including 0 or negatives, is
                ' stored as given.
                value = PropertyModify("sorter", value)
                If _sorter <> value Then
                    changed = True
                End If
                If changed Then
                    _sorter = value
                    PropertyHasChanged("sorter")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A pointer to VAT Tables (VATDEFAULTNO)
        ''' </summary>
        ''' <remarks>The default VAT Code associated with thie GL Account</remarks>
        <DataMember()>
        Public Overridable Property vatdefaultno() As Integer?
            Get
                Return _vatdefaultno
            End Get
            Set(ByVal value As Integer?)
                ' A VAT key of 0 is read as no default and stored as Nothing.
                If value IsNot Nothing AndAlso value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("vatdefaultno", value)
                If value Is Nothing Then
                    If _vatdefaultno IsNot Nothing Then
                        changed = True
                    End If
                Else
                    ' Any difference in value or null state counts as a change.
                    If Not value.Equals(_vatdefaultno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    ' Rejects a VAT key that has no C_VATTABLE row when checking is enabled,
                    ' leaving the field and cached object untouched.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Glaccount]", value))
                    End If
                    ' Dropping the cached VAT row makes the next Vatdefault read match the new
                    ' key.
                    _Vatdefault = Nothing
                    _vatdefaultno = value
                    PropertyHasChanged("vatdefaultno")
                End If
            End Set
        End Property
        <Browsable(True)>
        <IgnoreDataMember()>
        <JsonIgnore()>
        Public Overridable ReadOnly Property Vatdefault() As Global.melredor.Common.C_Vattable
            Get
                ' No VAT key means Nothing is returned and nothing is loaded.
                If _vatdefaultno Is Nothing Then
                    Return Nothing
                End If
                ' An empty cache is loaded on demand in auto-load mode; otherwise the read throws
                ' until loadVatdefault is called.
                If _Vatdefault Is Nothing Then
                    If __AutoLoad Then
                        loadVatdefault()
                    Else
                        Throw New Exception("Attempted to access Vatdefault before calling loadVatdefault [C_VATTABLE]")
                    End If
                End If
                Return _Vatdefault
            End Get
        End Property

        ''' <summary>
        ''' Display form of the VAT key, or Nothing when none is set.
        ''' </summary>
        Public ReadOnly Property vatdefaultno_NiceID() As String
            Get
                If vatdefaultno Is Nothing Then Return Nothing
                Return vatdefaultno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports cache presence only.
        ''' </summary>
        Public Function isloadedVatdefault() As Boolean
            If _Vatdefault Is Nothing Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Clears the cached VAT row and leaves _vatdefaultno as it is.
        ''' </summary>
        Public Sub unloadVatdefault()
            _Vatdefault = Nothing
        End Sub
        Public Sub loadVatdefault(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' With no context, auto-load mode returns quietly and explicit loading throws.
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadVatdefault")
                End If
            End If
            ' A null VAT key empties the cache and skips the context call.
            If _vatdefaultno Is Nothing Then
                _Vatdefault = Nothing
                Exit Sub
            End If
            ' Fetches when the cache is empty, reload is set, or the cached row's key differs from
            ' _vatdefaultno. cached chooses LoadCached over Load.
            If _Vatdefault Is Nothing OrElse reload OrElse (_Vatdefault IsNot Nothing AndAlso _Vatdefault.__primarykey <> _vatdefaultno) Then
                If cached Then
                    _Vatdefault = dd.LoadCached(Of Global.melredor.Common.C_Vattable)(_vatdefaultno)
                Else
                    _Vatdefault = dd.Load(Of Global.melredor.Common.C_Vattable)(_vatdefaultno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Assigns the VAT object and key together without the setter's checks. Passing Nothing
        ''' always raises a notification.
        ''' </summary>
        Public Sub setVatdefault(ob As Global.melredor.Common.C_Vattable)
            Dim changed As Boolean
            If isloadedVatdefault() Then
                If Vatdefault IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Vatdefault = ob
            If ob Is Nothing Then
                _vatdefaultno = Nothing
            Else
                ' An unchanged key suppresses the notification even if a new instance was passed.
                If _vatdefaultno IsNot Nothing AndAlso _vatdefaultno = ob.__primarykey Then
                    changed = False
                Else
                    ' The key from ob is converted to Integer before storing.
                    _vatdefaultno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("vatdefaultno")
            End If
        End Sub

        ''' <summary>
        ''' Account Code (ACCOUNTCODE)
        ''' </summary>
        ''' <remarks>Some accounts use an alternate code line to the melredor accountno</remarks>
        <DataMember()>
        Public Overridable Property accountcode() As String
            Get
                Return _accountcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    ' ACCOUNTCODE is capped at 255 characters; cutting it counts as a change.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                ' The PropertyModify result is compared and stored as returned.
                value = PropertyModify("accountcode", value)
                If value Is Nothing Then
                    If _accountcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_accountcode) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _accountcode = value
                    PropertyHasChanged("accountcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A pointer to Security Groups (RESTRICT_TO_SECURITYGROUPNO)
        ''' </summary>
        ''' <remarks>The security group able to use this account - leave blank if any user capable of changing GL allocations</remarks>
        <DataMember()>
        Public Overridable Property restrict_to_securitygroupno() As Integer?
            Get
                Return _restrict_to_securitygroupno
            End Get
            Set(ByVal value As Integer?)
                ' A group key of 0 is stored as Nothing, the same as leaving it blank.
                If value IsNot Nothing AndAlso value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("restrict_to_securitygroupno", value)
                If value Is Nothing Then
                    If _restrict_to_securitygroupno IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_restrict_to_securitygroupno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    ' Verifies that the security group row exists when a context is attached, it
                    ' is not loading, and __checkForeignExists is set.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Security_Group)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_SECURITY_GROUP #{0} Does Not Exist In Database [Glaccount]", value))
                    End If
                    ' Clears the cached group so it cannot belong to the old key.
                    _Restrict_To_Securitygroup = Nothing
                    _restrict_to_securitygroupno = value
                    PropertyHasChanged("restrict_to_securitygroupno")
                End If
            End Set
        End Property
        <Browsable(True)>
        <IgnoreDataMember()>
        <JsonIgnore()>
        Public Overridable ReadOnly Property Restrict_To_Securitygroup() As Global.melredor.Common.C_Security_Group
            Get
                ' No group key gives Nothing without any load attempt.
                If _restrict_to_securitygroupno Is Nothing Then
                    Return Nothing
                End If
                ' Loads on demand in auto-load mode; otherwise the read throws until the group is
                ' loaded explicitly.
                If _Restrict_To_Securitygroup Is Nothing Then
                    If __AutoLoad Then
                        loadRestrict_To_Securitygroup()
                    Else
                        Throw New Exception("Attempted to access Restrict_To_Securitygroup before calling loadRestrict_To_Securitygroup [C_SECURITY_GROUP]")
                    End If
                End If
                Return _Restrict_To_Securitygroup
            End Get
        End Property

        ''' <summary>
        ''' Display form of the group key, or Nothing when none is set.
        ''' </summary>
        Public ReadOnly Property restrict_to_securitygroupno_NiceID() As String
            Get
                If restrict_to_securitygroupno Is Nothing Then Return Nothing
                Return restrict_to_securitygroupno.ToString
            End Get
        End Property

        ''' <summary>
        ''' True when a group object is cached, without checking its key.
        ''' </summary>
        Public Function isloadedRestrict_To_Securitygroup() As Boolean
            If _Restrict_To_Securitygroup Is Nothing Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Drops the cached group but keeps the key.
        ''' </summary>
        Public Sub unloadRestrict_To_Securitygroup()
            _Restrict_To_Securitygroup = Nothing
        End Sub
        Public Sub loadRestrict_To_Securitygroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' A missing context is silent only in auto-load mode.
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadRestrict_To_Securitygroup")
                End If
            End If
            ' A null group key empties the cache and skips the context call.
            If _restrict_to_securitygroupno Is Nothing Then
                _Restrict_To_Securitygroup = Nothing
                Exit Sub
            End If
            ' Reloads when empty, forced, or keyed differently from _restrict_to_securitygroupno;
            ' cached selects LoadCached.
            If _Restrict_To_Securitygroup Is Nothing OrElse reload OrElse (_Restrict_To_Securitygroup IsNot Nothing AndAlso _Restrict_To_Securitygroup.__primarykey <> _restrict_to_securitygroupno) Then
                If cached Then
                    _Restrict_To_Securitygroup = dd.LoadCached(Of Global.melredor.Common.C_Security_Group)(_restrict_to_securitygroupno)
                Else
                    _Restrict_To_Securitygroup = dd.Load(Of Global.melredor.Common.C_Security_Group)(_restrict_to_securitygroupno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the group object and key directly. A matching key suppresses the notification, and
        ''' passing Nothing always notifies.
        ''' </summary>
        Public Sub setRestrict_To_Securitygroup(ob As Global.melredor.Common.C_Security_Group)
            Dim changed As Boolean
            If isloadedRestrict_To_Securitygroup() Then
                If Restrict_To_Securitygroup IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Restrict_To_Securitygroup = ob
            If ob Is Nothing Then
                _restrict_to_securitygroupno = Nothing
            Else
                If _restrict_to_securitygroupno IsNot Nothing AndAlso _restrict_to_securitygroupno = ob.__primarykey Then
                    changed = False
                Else
                    ' The primary key is converted to Integer for the nullable key field.
                    _restrict_to_securitygroupno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("restrict_to_securitygroupno")
            End If
        End Sub

        ''' <summary>
        ''' Maps dictionary keys to column types for SanitizeDictionary. Relation names such as
        ''' Acctype and Parentacc are listed with the type of their key. The default comparer is
        ''' case-sensitive, so acctype and Acctype are separate entries. The capacity of 12 only
        ''' sizes the table initially; the dictionary grows to hold all 16 entries.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, System.Type)
            Dim dict As New Dictionary(Of String, System.Type)(12)
            dict("accountno") = GetType(Integer)
            dict("acctype") = GetType(String)
            dict("Acctype") = GetType(String)
            dict("allowpost") = GetType(Boolean)
            dict("c_path") = GetType(String)
            dict("description") = GetType(String)
            dict("locked") = GetType(Boolean)
            dict("parentaccno") = GetType(Integer?)
            dict("Parentacc") = GetType(Integer?)
            dict("reconcilable") = GetType(Boolean)
            dict("sorter") = GetType(Integer)
            dict("vatdefault") = GetType(Integer?)
            dict("Vatdefault") = GetType(Integer?)
            dict("accountcode") = GetType(String)
            dict("restrict_to_securitygroupno") = GetType(Integer?)
            dict("Restrict_To_Securitygroup") = GetType(Integer?)
            Return dict
        End Function
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Passes this class's field map and the caller's dictionary to the inherited
            ' SanitizeDictionary. Being Shared, it needs no instance.
            Return SanitizeDictionary(_Fields(), dict)
        End Function


        ''' <summary>
        ''' Copies values straight into fields, so no truncation, zero mapping, existence check or
        ''' change notification happens, and cached related objects are not cleared. A missing key
        ''' leaves its field unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Sanitizing runs first, when asked, so the typed conversions below see the result of
            ' SanitizeDictionary.
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim val As Object = Nothing

            If dict.TryGetValue("accountno", val) Then
                ' DBNull stores Nothing, which for an Integer field means 0 and for a Boolean
                ' means False.
                If val Is DBNull.Value Then
                    _accountno = Nothing
                Else
                    _accountno = CType(val, Integer)
                End If
            End If

            ' The account type arrives under the key acctype, not acctypeno.
            If dict.TryGetValue("acctype", val) Then
                If val Is DBNull.Value Then
                    _acctypeno = Nothing
                Else
                    _acctypeno = CType(val, String)
                End If
            End If

            If dict.TryGetValue("allowpost", val) Then
                If val Is DBNull.Value Then
                    _allowpost = Nothing
                Else
                    _allowpost = CType(val, Boolean)
                End If
            End If

            If dict.TryGetValue("c_path", val) Then
                If val Is DBNull.Value Then
                    _c_path = Nothing
                Else
                    _c_path = CType(val, String)
                End If
            End If

            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CType(val, String)
                End If
            End If

            If dict.TryGetValue("locked", val) Then
                If val Is DBNull.Value Then
                    _locked = Nothing
                Else
                    _locked = CType(val, Boolean)
                End If
            End If

            If dict.TryGetValue("parentaccno", val) Then
                If val Is DBNull.Value Then
                    _parentaccno = Nothing
                Else
                    ' CType keeps the value as given, so a 0 here is stored as 0, not turned into
                    ' Nothing as the setter would do.
                    _parentaccno = CType(val, Integer?)
                End If
            End If

            If dict.TryGetValue("reconcilable", val) Then
                If val Is DBNull.Value Then
                    _reconcilable = Nothing
                Else
                    _reconcilable = CType(val, Boolean)
                End If
            End If

            If dict.TryGetValue("sorter", val) Then
                If val Is DBNull.Value Then
                    _sorter = Nothing
                Else
                    _sorter = CType(val, Integer)
                End If
            End If

            ' The VAT key is read under vatdefault, matching _ToDictionary and _Fields.
            If dict.TryGetValue("vatdefault", val) Then
                If val Is DBNull.Value Then
                    _vatdefaultno = Nothing
                Else
                    _vatdefaultno = CType(val, Integer?)
                End If
            End If

            If dict.TryGetValue("accountcode", val) Then
                If val Is DBNull.Value Then
                    _accountcode = Nothing
                Else
                    _accountcode = CType(val, String)
                End If
            End If

            ' The group key uses its full column name, unlike the account type and VAT keys.
            If dict.TryGetValue("restrict_to_securitygroupno", val) Then
                If val Is DBNull.Value Then
                    _restrict_to_securitygroupno = Nothing
                Else
                    _restrict_to_securitygroupno = CType(val, Integer?)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Writes the same twelve keys that _FromDictionary reads, so a round trip restores every
        ''' field. An empty nullable key boxes to Nothing, not DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(12)
            dict("accountno") = _accountno
            dict("acctype") = _acctypeno
            dict("allowpost") = _allowpost
            dict("c_path") = _c_path
            dict("description") = _description
            dict("locked") = _locked
            dict("parentaccno") = _parentaccno
            dict("reconcilable") = _reconcilable
            dict("sorter") = _sorter
            dict("vatdefault") = _vatdefaultno
            dict("accountcode") = _accountcode
            dict("restrict_to_securitygroupno") = _restrict_to_securitygroupno
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, so only columns present in the result set
        ''' are read, and the other fields keep their values. Like _FromDictionary, it writes fields
        ''' directly and raises no notification.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

            Dim idx As Integer = 0

            If colidx.TryGetValue("accountno", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL key column becomes 0, the Integer default.
                    _accountno = 0
                Else
                    _accountno = reader.GetInt32(idx)
                End If
            End If

            ' The account type column is named acctype and is read as a string into _acctypeno.
            If colidx.TryGetValue("acctype", idx) Then
                If reader.IsDBNull(idx) Then
                    _acctypeno = Nothing
                Else
                    _acctypeno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("allowpost", idx) Then
                If reader.IsDBNull(idx) Then
                    ' NULL flags read as False, the same value DBNull gives in _FromDictionary.
                    _allowpost = False
                Else
                    _allowpost = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("c_path", idx) Then
                If reader.IsDBNull(idx) Then
                    _c_path = Nothing
                Else
                    _c_path = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("locked", idx) Then
                If reader.IsDBNull(idx) Then
                    _locked = False
                Else
                    _locked = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("parentaccno", idx) Then
                If reader.IsDBNull(idx) Then
                    _parentaccno = Nothing
                Else
                    ' A stored parent of 0 is kept as 0 here, unlike in the setter.
                    _parentaccno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("reconcilable", idx) Then
                If reader.IsDBNull(idx) Then
                    _reconcilable = False
                Else
                    _reconcilable = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("sorter", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL sort order becomes 0.
                    _sorter = 0
                Else
                    _sorter = reader.GetInt32(idx)
                End If
            End If

            ' The VAT column is named vatdefault, as in the dictionary methods.
            If colidx.TryGetValue("vatdefault", idx) Then
                If reader.IsDBNull(idx) Then
                    _vatdefaultno = Nothing
                Else
                    _vatdefaultno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("accountcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _accountcode = Nothing
                Else
                    _accountcode = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("restrict_to_securitygroupno", idx) Then
                If reader.IsDBNull(idx) Then
                    _restrict_to_securitygroupno = Nothing
                Else
                    ' The group key is read as a 32-bit integer into the nullable field.
                    _restrict_to_securitygroupno = reader.GetInt32(idx)
                End If
            End If

        End Sub

    End Class


End Namespace
