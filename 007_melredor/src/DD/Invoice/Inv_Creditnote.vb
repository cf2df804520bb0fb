' Maps one row of the INV_CREDITNOTE table onto an object. A data reader or a dictionary fills the
' fields, and the object writes them back out as a dictionary keyed by column name. Setters bound
' Decimal amounts, truncate strings and fold a zero foreign key into Nothing. Each setter then
' passes the value through the inherited PropertyModify hook and reports a real change through
' PropertyHasChanged. Each foreign key pairs a nullable id with a lazily loaded object: the setter
' can reject ids the context reports as absent, the getter loads on demand or throws depending on
' __AutoLoad, and the set method keeps id and object in step. The bulk loaders write the backing
' fields directly, so none of the setter logic runs on that path.
Imports melredor.Utils
Imports melredor.DD.Common
Imports melredor.DD.Customer
Imports melredor.DD.Tax
Imports melredor.DD.Employee
Imports melredor.DD.Project

Namespace DD.Invoice
''' <summary>
''' Under DataContract only members marked DataMember are serialized. The column properties travel,
''' while the navigation objects (marked IgnoreDataMember, and JsonIgnore for Json.NET) and the
''' _NiceID helpers (which carry no DataMember) stay out of the serialized form.
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract()>  _
Public Class Inv_Creditnote
	Inherits DDbase

	#Region " Foreign Key(s) "
   
	#End Region
		
	#Region " Properties "

    ''' <summary>
    ''' Table name reported to DDbase. The keys used below in _ToDictionary, _FromDictionary and
    ''' _FromSQLReader are column names within this table.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_CREDITNOTE"
        End Get
    End Property

    ''' <summary>
    ''' Generic key accessor over creditnoteno. Reads return the Integer boxed as Object. Writes go
    ''' through the creditnoteno setter, so a key assigned here passes through PropertyModify and
    ''' raises change notification like any other edit.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return creditnoteno
        End Get
        Set(ByVal value As Object)
            ' CInt converts numeric values and numeric strings, rounding halves to even (2.5 gives
            ' 2, 3.5 gives 4). CInt of Nothing yields 0, and text such as "abc" throws
            ' InvalidCastException before the setter runs.
            creditnoteno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Column name that pairs with __primarykey. It is the same literal used as the dictionary key
    ''' and the reader column for this field below.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "creditnoteno"
        End Get
    End Property
	
	''' <summary>
	''' Backing store for the key. It is a plain Integer, so an unassigned key reads as 0, and a
	''' DBNull coming through either loader also ends up as 0.
	''' </summary>
	Private _creditnoteno As Integer

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property creditnoteno() As Integer
        Get
            Return _creditnoteno
        End Get
        Set(ByVal value As Integer)
            ' Every setter in this class has the same shape: optionally normalise the incoming
            ' value, let PropertyModify substitute its own result, then store and notify only when
            ' the stored value really differs. This one does no normalising, so 0 and negative
            ' keys are accepted as given.
            Dim __changed = False
            ' The value returned here, not the original argument, is what gets compared and
            ' stored. Any rewriting done by PropertyModify therefore takes effect before the
            ' equality test.
            value = PropertyModify("creditnoteno", value)
            If _creditnoteno <> value Then
                __changed = True
            End If

            ' Assigning the same key twice (for example 17, then 17 again) leaves __changed False
            ' the second time, so PropertyHasChanged fires only for the first assignment.
            If __changed Then
                _creditnoteno = value
                PropertyHasChanged("creditnoteno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Display form of the key. Unlike the foreign-key _NiceID helpers it never returns Nothing,
	''' because the key is a plain Integer; an unassigned key shows as "0".
	''' </summary>
	Public ReadOnly Property creditnoteno_NiceID() As String
        Get
            Return creditnoteno.ToString()
        End Get
    End Property
	
	''' <summary>
	''' Cash portion of the credit. Like every Decimal column in this class, its setter keeps it
	''' within the bounds Main reports for precision 12, scale 2.
	''' </summary>
	Private _amount_cash As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_cash() As Decimal
        Get
            Return _amount_cash
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' The upper clamp applies only when there is no context or the context is not loading.
            ' While _ddx._loading is True, an oversized value reaches PropertyModify unchanged.
            ' The next line applies the same rule to the lower bound from
            ' Main.MinValuePrecisionScale.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_cash", value)
            ' Decimal equality is numeric, so 1.5 and 1.50 count as equal. Re-entering an amount
            ' with a different number of decimals raises no notification.
            If _amount_cash <> value Then
                __changed = True
            End If

            ' The field is written before PropertyHasChanged is called, so anything reacting to
            ' the notification already reads the new amount.
            If __changed Then
                _amount_cash = value
                PropertyHasChanged("amount_cash")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Cheque portion of the credit. The cheque number itself lives separately in chequeno and is
	''' not validated against this amount.
	''' </summary>
	Private _amount_cheque As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_cheque() As Decimal
        Get
            Return _amount_cheque
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' Clamped exactly like amount_cash: a value over the upper bound is replaced by that
            ' bound unless the context is mid-load.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_cheque", value)
            If _amount_cheque <> value Then
                __changed = True
            End If

            If __changed Then
                _amount_cheque = value
                PropertyHasChanged("amount_cheque")
            End If

        End Set
    End Property
	
	''' <summary>
	''' On-account portion of the credit. It shares the (12, 2) bounds and the compare-then-notify
	''' rule of the other payment amounts.
	''' </summary>
	Private _amount_onaccount As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_onaccount() As Decimal
        Get
            Return _amount_onaccount
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' Outside loading, any input above the bound is stored as the bound. Entering it twice
            ' in a row therefore notifies only once.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_onaccount", value)
            If _amount_onaccount <> value Then
                __changed = True
            End If

            If __changed Then
                _amount_onaccount = value
                PropertyHasChanged("amount_onaccount")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Credit-card portion of the credit. No total across the payment fields is computed or
	''' enforced by these setters.
	''' </summary>
	Private _amount_creditcard As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_creditcard() As Decimal
        Get
            Return _amount_creditcard
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' Same conditional clamp as the other amounts. A context that is loading lets an
            ' out-of-range value through to PropertyModify.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_creditcard", value)
            If _amount_creditcard <> value Then
                __changed = True
            End If

            If __changed Then
                _amount_creditcard = value
                PropertyHasChanged("amount_creditcard")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Debit-card portion of the credit, following the same pattern as amount_creditcard.
	''' </summary>
	Private _amount_debitcard As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_debitcard() As Decimal
        Get
            Return _amount_debitcard
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_debitcard", value)
            If _amount_debitcard <> value Then
                __changed = True
            End If

            If __changed Then
                _amount_debitcard = value
                PropertyHasChanged("amount_debitcard")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Direct-bank portion of the credit. It is stored independently of the other payment fields.
	''' </summary>
	Private _amount_directbank As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_directbank() As Decimal
        Get
            Return _amount_directbank
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_directbank", value)
            If _amount_directbank <> value Then
                __changed = True
            End If

            If __changed Then
                _amount_directbank = value
                PropertyHasChanged("amount_directbank")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Catch-all payment portion for methods without a dedicated column. It is bounded the same way
	''' as the others.
	''' </summary>
	Private _amount_other As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property amount_other() As Decimal
        Get
            Return _amount_other
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' The same (12, 2) arguments are used for the check and the replacement, so a clamped
            ' value always equals the bound that was tested.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("amount_other", value)
            If _amount_other <> value Then
                __changed = True
            End If

            If __changed Then
                _amount_other = value
                PropertyHasChanged("amount_other")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable foreign key to C_Audit_Trail. Nothing means no linked audit row, and the setter
	''' folds 0 into Nothing so the two are never stored differently.
	''' </summary>
	Private _auditno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno() As Integer?
        Get
            Return _auditno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            ' Comparing a nullable to 0 yields Nothing when value is Nothing, and If treats that
            ' as False. So only a real 0 is turned into Nothing: 0 becomes Nothing, Nothing stays
            ' Nothing, 12 stays 12.
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("auditno", value)
            ' Null-safe change test. A non-null value is compared with Equals against the stored
            ' nullable; a null value counts as a change only when something was stored before. For
            ' a stored 4: new 4 gives no change, new Nothing gives a change. For a stored Nothing,
            ' new Nothing gives none.
            If Not value Is Nothing Then
                If Not value.Equals(_auditno) Then
                    __changed = True
                End If
            ElseIf Not _auditno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' The existence lookup runs only when a context is attached, the new id is
                ' non-null, the context is not loading and __checkForeignExists is set. Clearing
                ' the key to Nothing never queries anything, and Exists, as the last operand, is
                ' reached only after every other test passes.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                    ' The throw happens before any field is touched. A rejected id therefore
                    ' leaves both _auditno and the cached Audit object exactly as they were.
                    Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                ' The cached object is dropped whenever the id changes, so the Audit getter cannot
                ' hand back the row for the old id. The next read either reloads or throws.
                Me._Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Lazily filled cache for the audit row. Nothing here means the row is not loaded, not
	''' necessarily that no row is linked.
	''' </summary>
	Private _Audit As melredor.Common.C_Audit_Trail = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Audit() As melredor.Common.C_Audit_Trail
        Get
            ' A null id short-circuits to Nothing without touching the cache or the context, so
            ' reading Audit on an unlinked credit note never throws.
            If Not _auditno.HasValue Then Return Nothing
            If _Audit Is Nothing Then
                ' With __AutoLoad on, the getter loads on demand. If no context is attached,
                ' loadAudit returns quietly and this getter then returns Nothing. With __AutoLoad
                ' off, callers must call loadAudit before reading.
                If Me.__AutoLoad Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If

            Return _Audit
        End Get
    End Property
	
	''' <summary>
	''' Returns Nothing when there is no link, and otherwise the id as text; for example, 42 gives
	''' "42".
	''' </summary>
	Public ReadOnly Property auditno_NiceID() As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString()
        End Get
    End Property
	
	''' <summary>
	''' Reports only whether the cache is filled. It does not check that the cached row still
	''' matches _auditno.
	''' </summary>
	Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function
	
	''' <summary>
	''' Clears only the cache; the id stays. The next Audit read then reloads or throws, depending
	''' on __AutoLoad.
	''' </summary>
	Public Sub unloadAudit()
        _Audit = Nothing
    End Sub
	
	''' <summary>
	''' Loads the audit row for the current id. reload forces a fresh fetch even when a matching
	''' object is cached. cached selects the context's LoadCached call instead of Load. Both
	''' arguments default to False.
	''' </summary>
	Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        ' Without a context, an auto-loading entity gives up silently, which is what lets the
        ' Audit getter return Nothing. Otherwise the missing context is reported as an exception.
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadAudit")
        End If
        ' A null id also empties the cache before returning, so a stale object never outlives an
        ' unlinked key.
        If Not _auditno.HasValue Then _Audit = Nothing : Exit Sub

        ' An existing cache is kept only when reload is False and its __primarykey equals the
        ' current id; every other case falls through to the fetch. For example, cached row 7 with
        ' id 7 and no reload returns early. If _FromDictionary has since set the id to 8, row 8 is
        ' fetched.
        If Not _Audit Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Audit Is Nothing Then
                'do nothing & fall through
            ElseIf _Audit.__primarykey <> _auditno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        ' The context's result replaces the cache unconditionally, whichever of the two calls is
        ' used.
        If cached Then
            _Audit = ctx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = ctx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
        End If
    End Sub
	
	''' <summary>
	''' Links an audit object directly, setting id and cache together. It skips the existence check,
	''' zero folding and PropertyModify that the auditno setter applies, and raises notification
	''' under the auditno name.
	''' </summary>
	Public Sub setAudit(ByVal ob As melredor.Common.C_Audit_Trail)
        Dim __changed As Boolean
        ' Starting guess: a cached object counts as changed only if ob is a different reference,
        ' and an empty cache always counts as changed.
        If isloadedAudit() Then __changed = (Not Audit Is ob) Else __changed = True
        _Audit = ob
        ' Passing Nothing clears both id and cache while __changed keeps its starting guess. With
        ' an empty cache, the call notifies even if the id was already Nothing.
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            ' A matching id overrides the guess and suppresses notification. Example: id 5 with
            ' cached object A, then setAudit(B) where B is keyed 5. The references differ but the
            ' ids agree, so _Audit becomes B and nothing is raised. With id 5 and ob keyed 9, the
            ' id becomes 9 and auditno is reported changed.
            If Not _auditno Is Nothing AndAlso _auditno = ob.__primarykey Then __changed = False Else _auditno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("auditno")
        End If
    End Sub
	
	''' <summary>
	''' Nullable foreign key to C_Branches. It uses the same zero-to-Nothing folding, null-safe
	''' change test and optional existence check as auditno.
	''' </summary>
	Private _branchno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As Integer?
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("branchno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_branchno) Then
                    __changed = True
                End If
            ElseIf Not _branchno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Branch ids are checked against C_Branches only outside loading. While
                ' _ddx._loading is True, any branch id is accepted without a lookup.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                    ' The message embeds the rejected id, e.g. "C_BRANCHES #3 Does Not Exist In
                    ' Database [Inv_Creditnote]".
                    Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                ' The cache is reset before the id is written and before notification. A handler
                ' that reads Branch in response therefore never sees the previous branch's object.
                Me._Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Cached branch row. It is filled by loadBranch or setBranch and cleared whenever branchno
	''' changes through its setter.
	''' </summary>
	Private _Branch As melredor.Common.C_Branches = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get
            ' Same contract as Audit: Nothing for a null id, an on-demand load under __AutoLoad,
            ' and otherwise an exception that names loadBranch.
            If Not _branchno.HasValue Then Return Nothing
            If _Branch Is Nothing Then
                If Me.__AutoLoad Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If

            Return _Branch
        End Get
    End Property
	
	Public ReadOnly Property branchno_NiceID() As String
        Get
            If Not branchno.HasValue Then Return Nothing
            Return branchno.ToString()
        End Get
    End Property
	
	Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
	
	''' <summary>
	''' Mirrors loadAudit for branches. It exits early only for a cached row whose key equals
	''' branchno when no reload is requested.
	''' </summary>
	Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
        If Not _branchno.HasValue Then _Branch = Nothing : Exit Sub

        If Not _Branch Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Branch Is Nothing Then
                'do nothing & fall through
            ElseIf _Branch.__primarykey <> _branchno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Branch = ctx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = ctx.Load(Of melredor.Common.C_Branches)(_branchno)
        End If
    End Sub
	
	''' <summary>
	''' Example: branchno is Nothing and setBranch is given an object keyed 2. The cache was empty,
	''' so __changed starts True. The id check fails because branchno is Nothing, so branchno
	''' becomes 2 and is reported.
	''' </summary>
	Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)
        Dim __changed As Boolean
        If isloadedBranch() Then __changed = (Not Branch Is ob) Else __changed = True
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            ' System.Convert.ToInt32 accepts a boxed key of any convertible numeric type, so an
            ' object whose key is boxed as a Long still yields an Integer id, provided it fits in
            ' 32 bits.
            If Not _branchno Is Nothing AndAlso _branchno = ob.__primarykey Then __changed = False Else _branchno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("branchno")
        End If
    End Sub
	
	''' <summary>
	''' Free-text cheque number capped at 20 characters. Nothing is allowed and is kept distinct
	''' from the empty string.
	''' </summary>
	Private _chequeno As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property chequeno() As String
        Get
            Return _chequeno
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' Truncation also forces __changed True, so an over-long input notifies even when its
            ' first 20 characters equal the stored text. Example: stored "ABC12345678901234567";
            ' input is that string plus "XYZ" (23 characters). It is cut back to the stored value
            ' yet still raises PropertyHasChanged.
            If Not value Is Nothing AndAlso value.Length > 20 Then value = value.Substring(0, 20) : __changed = True
            value = PropertyModify("chequeno", value)
            ' String.Equals is ordinal and case-sensitive, so changing only the case ("abc" to
            ' "ABC") counts as a change, and so does switching between "" and Nothing.
            If Not value Is Nothing Then
                If Not value.Equals(_chequeno) Then
                    __changed = True
                End If
            ElseIf Not _chequeno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _chequeno = value
                PropertyHasChanged("chequeno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Credit-note date as a nullable Date. This setter applies no rounding and no time stripping.
	''' </summary>
	Private _creditnotedate As Date?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property creditnotedate() As Date?
        Get
            Return _creditnotedate
        End Get
        Set(ByVal value As Date?)
            Dim __changed = False
            value = PropertyModify("creditnotedate", value)
            If Not value Is Nothing Then
                ' Date equality compares the full tick value, so two values on the same day but
                ' one second apart count as a change.
                If Not value.Equals(_creditnotedate) Then
                    __changed = True
                End If
            ElseIf Not _creditnotedate Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _creditnotedate = value
                PropertyHasChanged("creditnotedate")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Credit-note type text, capped at 255 characters by the same cut-and-notify rule as chequeno.
	''' No fixed list of type values is enforced here.
	''' </summary>
	Private _creditnotetype As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property creditnotetype() As String
        Get
            Return _creditnotetype
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' A 300-character input keeps its first 255 characters. A null input skips the length
            ' test entirely.
            If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
            value = PropertyModify("creditnotetype", value)
            If Not value Is Nothing Then
                If Not value.Equals(_creditnotetype) Then
                    __changed = True
                End If
            ElseIf Not _creditnotetype Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _creditnotetype = value
                PropertyHasChanged("creditnotetype")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable foreign key to the customer Dbmaster row. The copied customer_name,
	''' customer_address and customer_vatno columns are separate fields and are not refreshed when
	''' this id changes.
	''' </summary>
	Private _custno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property custno() As Integer?
        Get
            Return _custno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("custno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_custno) Then
                    __changed = True
                End If
            ElseIf Not _custno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Customer ids are verified against Dbmaster under the same conditions as the
                ' other keys. A failure reports "DBMASTER #id" with the class name in brackets.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                ' Dropping _Cust here means a Cust read after switching customers cannot return
                ' the previous customer's object.
                Me._Cust = Nothing
                _custno = value
                PropertyHasChanged("custno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Cached customer row, filled only through loadCust or setCust.
	''' </summary>
	Private _Cust As melredor.Customer.Dbmaster = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Cust() As melredor.Customer.Dbmaster
        Get
            ' With no customer id this returns Nothing regardless of __AutoLoad, even if an object
            ' is still cached from earlier.
            If Not _custno.HasValue Then Return Nothing
            If _Cust Is Nothing Then
                If Me.__AutoLoad Then
                    loadCust()
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If

            Return _Cust
        End Get
    End Property
	
	Public ReadOnly Property custno_NiceID() As String
        Get
            If Not custno.HasValue Then Return Nothing
            Return custno.ToString()
        End Get
    End Property
	
	Public Function isloadedCust() As Boolean
        If _Cust Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadCust()
        _Cust = Nothing
    End Sub
	
	''' <summary>
	''' Passing cached:=True asks the context's LoadCached for the customer instead of a fresh Load;
	''' the choice is left to the caller.
	''' </summary>
	Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCust")
        End If
        If Not _custno.HasValue Then _Cust = Nothing : Exit Sub

        If Not _Cust Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Cust Is Nothing Then
                'do nothing & fall through
            ElseIf _Cust.__primarykey <> _custno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Cust = ctx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
        Else
            _Cust = ctx.Load(Of melredor.Customer.Dbmaster)(_custno)
        End If
    End Sub
	
	''' <summary>
	''' Example: custno is 10 and no customer is cached; setCust is given an object keyed 10.
	''' __changed starts True because the cache was empty. The matching id then resets it to False,
	''' so the object is cached without any notification.
	''' </summary>
	Public Sub setCust(ByVal ob As melredor.Customer.Dbmaster)
        Dim __changed As Boolean
        If isloadedCust() Then __changed = (Not Cust Is ob) Else __changed = True
        _Cust = ob
        If ob Is Nothing Then
            _custno = Nothing
        Else
            If Not _custno Is Nothing AndAlso _custno = ob.__primarykey Then __changed = False Else _custno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("custno")
        End If
    End Sub
	
	''' <summary>
	''' Address text copied onto the credit note, up to 1000 characters. It is a plain column with
	''' no link to the billing or delivery address keys.
	''' </summary>
	Private _customer_address As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property customer_address() As String
        Get
            Return _customer_address
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' A 1200-character address is cut to 1000 and always notifies, per the truncation
            ' rule.
            If Not value Is Nothing AndAlso value.Length > 1000 Then value = value.Substring(0, 1000) : __changed = True
            value = PropertyModify("customer_address", value)
            If Not value Is Nothing Then
                If Not value.Equals(_customer_address) Then
                    __changed = True
                End If
            ElseIf Not _customer_address Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _customer_address = value
                PropertyHasChanged("customer_address")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Customer name copied onto the credit note, capped at 100 characters.
	''' </summary>
	Private _customer_name As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property customer_name() As String
        Get
            Return _customer_name
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' An input of 130 characters keeps its first 100. One of exactly 100 passes untouched
            ' and notifies only if it differs.
            If Not value Is Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : __changed = True
            value = PropertyModify("customer_name", value)
            If Not value Is Nothing Then
                If Not value.Equals(_customer_name) Then
                    __changed = True
                End If
            ElseIf Not _customer_name Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _customer_name = value
                PropertyHasChanged("customer_name")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Customer VAT number text, capped at 50 characters. No format check is made here.
	''' </summary>
	Private _customer_vatno As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property customer_vatno() As String
        Get
            Return _customer_vatno
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' For example, a 60-character input is stored as its first 50 characters, and the cut
            ' alone is enough to raise notification.
            If Not value Is Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : __changed = True
            value = PropertyModify("customer_vatno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_customer_vatno) Then
                    __changed = True
                End If
            ElseIf Not _customer_vatno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _customer_vatno = value
                PropertyHasChanged("customer_vatno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Amount still due, held as a Decimal column and clamped to the (12, 2) bounds outside
	''' loading. due_vat is a separate field and is not derived from it here.
	''' </summary>
	Private _due As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property due() As Decimal
        Get
            Return _due
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' The clamp runs before PropertyModify, so the hook sees the bounded amount rather
            ' than the caller's value.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("due", value)
            If _due <> value Then
                __changed = True
            End If

            If __changed Then
                _due = value
                PropertyHasChanged("due")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable edit timestamp, written only through its setter or the loaders. Nothing in this
	''' class stamps it automatically when other fields change.
	''' </summary>
	Private _edit_date As Date?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property edit_date() As Date?
        Get
            Return _edit_date
        End Get
        Set(ByVal value As Date?)
            Dim __changed = False
            value = PropertyModify("edit_date", value)
            If Not value Is Nothing Then
                If Not value.Equals(_edit_date) Then
                    __changed = True
                End If
            ElseIf Not _edit_date Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _edit_date = value
                PropertyHasChanged("edit_date")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable employee key for the editor. The dictionary and reader use the key edit_user for
	''' it, while notifications use the name edit_userno.
	''' </summary>
	Private _edit_userno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property edit_userno() As Integer?
        Get
            Return _edit_userno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("edit_userno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_edit_userno) Then
                    __changed = True
                End If
            ElseIf Not _edit_userno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Checked against Employees, the same table as empno. The two keys are still
                ' validated and cached independently.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Edit_User = Nothing
                _edit_userno = value
                PropertyHasChanged("edit_userno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Cached editor row, separate from _Emp. When both ids name the same employee, each cache may
	''' still hold its own object.
	''' </summary>
	Private _Edit_User As melredor.Employee.Employees = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Edit_User() As melredor.Employee.Employees
        Get
            ' A null editor id returns Nothing directly. Otherwise an empty cache is loaded or
            ' reported, depending on __AutoLoad.
            If Not _edit_userno.HasValue Then Return Nothing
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
	
	Public ReadOnly Property edit_userno_NiceID() As String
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
	''' Loads the editor row through the context. The early-exit rule compares the cached row's
	''' __primarykey with _edit_userno.
	''' </summary>
	Public Sub loadEdit_User(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadEdit_User")
        End If
        If Not _edit_userno.HasValue Then _Edit_User = Nothing : Exit Sub

        If Not _Edit_User Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Edit_User Is Nothing Then
                'do nothing & fall through
            ElseIf _Edit_User.__primarykey <> _edit_userno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Edit_User = ctx.LoadCached(Of melredor.Employee.Employees)(_edit_userno)
        Else
            _Edit_User = ctx.Load(Of melredor.Employee.Employees)(_edit_userno)
        End If
    End Sub
	
	''' <summary>
	''' Sets the editor object and id together. As with the other set methods, PropertyHasChanged
	''' fires only when the id differs, apart from the clear-with-empty-cache case.
	''' </summary>
	Public Sub setEdit_User(ByVal ob As melredor.Employee.Employees)
        Dim __changed As Boolean
        If isloadedEdit_User() Then __changed = (Not Edit_User Is ob) Else __changed = True
        _Edit_User = ob
        If ob Is Nothing Then
            _edit_userno = Nothing
        Else
            If Not _edit_userno Is Nothing AndAlso _edit_userno = ob.__primarykey Then __changed = False Else _edit_userno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("edit_userno")
        End If
    End Sub
	
	''' <summary>
	''' Nullable employee key for the employee on the credit note, with the same folding and
	''' validation rules as edit_userno.
	''' </summary>
	Private _empno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empno() As Integer?
        Get
            Return _empno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("empno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_empno) Then
                    __changed = True
                End If
            ElseIf Not _empno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' A missing employee is reported with the same "EMPLOYEES #id" text as the editor
                ' check, so the message alone does not tell the two keys apart.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                ' Only _Emp is cleared here; the editor cache is untouched even if both refer to
                ' the same employee.
                Me._Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If

        End Set
    End Property
	
	Private _Emp As melredor.Employee.Employees = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Emp() As melredor.Employee.Employees
        Get
            If Not _empno.HasValue Then Return Nothing
            If _Emp Is Nothing Then
                If Me.__AutoLoad Then
                    loadEmp()
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If

            Return _Emp
        End Get
    End Property
	
	Public ReadOnly Property empno_NiceID() As String
        Get
            If Not empno.HasValue Then Return Nothing
            Return empno.ToString()
        End Get
    End Property
	
	Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadEmp()
        _Emp = Nothing
    End Sub
	
	''' <summary>
	''' Same load sequence as the other lookups: context guard, null-id clear, cache reuse check,
	''' then Load or LoadCached.
	''' </summary>
	Public Sub loadEmp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadEmp")
        End If
        If Not _empno.HasValue Then _Emp = Nothing : Exit Sub

        If Not _Emp Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Emp Is Nothing Then
                'do nothing & fall through
            ElseIf _Emp.__primarykey <> _empno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Emp = ctx.LoadCached(Of melredor.Employee.Employees)(_empno)
        Else
            _Emp = ctx.Load(Of melredor.Employee.Employees)(_empno)
        End If
    End Sub
	
	''' <summary>
	''' Example: empno 3 with cached employee A, then setEmp(Nothing). A is a different reference
	''' from Nothing, so __changed is True; empno and the cache are cleared and empno is reported.
	''' </summary>
	Public Sub setEmp(ByVal ob As melredor.Employee.Employees)
        Dim __changed As Boolean
        If isloadedEmp() Then __changed = (Not Emp Is ob) Else __changed = True
        _Emp = ob
        If ob Is Nothing Then
            _empno = Nothing
        Else
            If Not _empno Is Nothing AndAlso _empno = ob.__primarykey Then __changed = False Else _empno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("empno")
        End If
    End Sub
	
	''' <summary>
	''' Nullable key of the Inv_Invoice the credit note refers to. The setter only checks that the
	''' invoice exists, not that its customer or totals agree with this record.
	''' </summary>
	Private _invoiceno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("invoiceno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_invoiceno) Then
                    __changed = True
                End If
            ElseIf Not _invoiceno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Invoice ids are looked up through _ddx.Exists for Inv_Invoice, and only after
                ' the cheaper conditions pass.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Invoice)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Invoice = Nothing
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Cached invoice row. It is cleared by the invoiceno setter and by unloadInvoice.
	''' </summary>
	Private _Invoice As melredor.Invoice.Inv_Invoice = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Invoice() As melredor.Invoice.Inv_Invoice
        Get
            ' With no invoice id this returns Nothing without consulting the cache or the context.
            If Not _invoiceno.HasValue Then Return Nothing
            If _Invoice Is Nothing Then
                If Me.__AutoLoad Then
                    loadInvoice()
                Else
                    Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                End If
            End If

            Return _Invoice
        End Get
    End Property
	
	Public ReadOnly Property invoiceno_NiceID() As String
        Get
            If Not invoiceno.HasValue Then Return Nothing
            Return invoiceno.ToString()
        End Get
    End Property
	
	Public Function isloadedInvoice() As Boolean
        If _Invoice Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadInvoice()
        _Invoice = Nothing
    End Sub
	
	''' <summary>
	''' Refetches only when the cache is empty, reload is True, or the cached invoice's key no
	''' longer matches invoiceno.
	''' </summary>
	Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadInvoice")
        End If
        If Not _invoiceno.HasValue Then _Invoice = Nothing : Exit Sub

        If Not _Invoice Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Invoice Is Nothing Then
                'do nothing & fall through
            ElseIf _Invoice.__primarykey <> _invoiceno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Invoice = ctx.LoadCached(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
        Else
            _Invoice = ctx.Load(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
        End If
    End Sub
	
	Public Sub setInvoice(ByVal ob As melredor.Invoice.Inv_Invoice)
        Dim __changed As Boolean
        ' The comparison is by reference, so a freshly loaded copy of the same invoice starts out
        ' as a change until the id check below settles it.
        If isloadedInvoice() Then __changed = (Not Me.Invoice Is ob) Else __changed = True
        _Invoice = ob
        If ob Is Nothing Then
            _invoiceno = Nothing
        Else
            If Not _invoiceno Is Nothing AndAlso _invoiceno = ob.__primarykey Then __changed = False Else _invoiceno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("invoiceno")
        End If
    End Sub
	
	''' <summary>
	''' Free-text note capped at 100 characters, using the same cut-and-notify rule as the other
	''' strings.
	''' </summary>
	Private _note As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' For example, a 150-character note keeps its first 100 characters and raises
            ' notification even if those match the stored note.
            If Not value Is Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : __changed = True
            value = PropertyModify("note", value)
            If Not value Is Nothing Then
                If Not value.Equals(_note) Then
                    __changed = True
                End If
            ElseIf Not _note Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _note = value
                PropertyHasChanged("note")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Rounding adjustment stored as its own Decimal. It is clamped but never recomputed from the
	''' totals in this class.
	''' </summary>
	Private _rounding As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property rounding() As Decimal
        Get
            Return _rounding
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("rounding", value)
            If _rounding <> value Then
                __changed = True
            End If

            If __changed Then
                _rounding = value
                PropertyHasChanged("rounding")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Tax total stored as given (after clamping). The totalex, taxtotal and totalinc setters do
	''' not keep one another consistent.
	''' </summary>
	Private _taxtotal As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property taxtotal() As Decimal
        Get
            Return _taxtotal
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("taxtotal", value)
            If _taxtotal <> value Then
                __changed = True
            End If

            If __changed Then
                _taxtotal = value
                PropertyHasChanged("taxtotal")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable key of the till (Inv_Tillno) on which the credit note was taken, with the usual
	''' zero folding and existence check.
	''' </summary>
	Private _tillno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property tillno() As Integer?
        Get
            Return _tillno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("tillno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_tillno) Then
                    __changed = True
                End If
            ElseIf Not _tillno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' The till id is checked only outside loading and only when __checkForeignExists
                ' is set.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Tillno)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                ' Clearing _Till first means the Till getter cannot return the object for the
                ' previous till.
                Me._Till = Nothing
                _tillno = value
                PropertyHasChanged("tillno")
            End If

        End Set
    End Property
	
	Private _Till As melredor.Invoice.Inv_Tillno = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Till() As melredor.Invoice.Inv_Tillno
        Get
            If Not _tillno.HasValue Then Return Nothing
            If _Till Is Nothing Then
                If Me.__AutoLoad Then
                    loadTill()
                Else
                    Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
                End If
            End If

            Return _Till
        End Get
    End Property
	
	Public ReadOnly Property tillno_NiceID() As String
        Get
            If Not tillno.HasValue Then Return Nothing
            Return tillno.ToString()
        End Get
    End Property
	
	Public Function isloadedTill() As Boolean
        If _Till Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadTill()
        _Till = Nothing
    End Sub
	
	''' <summary>
	''' Loads the till row for tillno. Without a context it exits silently under __AutoLoad and
	''' throws otherwise.
	''' </summary>
	Public Sub loadTill(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadTill")
        End If
        If Not _tillno.HasValue Then _Till = Nothing : Exit Sub

        If Not _Till Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Till Is Nothing Then
                'do nothing & fall through
            ElseIf _Till.__primarykey <> _tillno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Till = ctx.LoadCached(Of melredor.Invoice.Inv_Tillno)(_tillno)
        Else
            _Till = ctx.Load(Of melredor.Invoice.Inv_Tillno)(_tillno)
        End If
    End Sub
	
	''' <summary>
	''' Example: tillno 4 with no till cached; setTill is given an object keyed 6. __changed starts
	''' True, the ids differ, so tillno becomes 6 and is reported.
	''' </summary>
	Public Sub setTill(ByVal ob As melredor.Invoice.Inv_Tillno)
        Dim __changed As Boolean
        If isloadedTill() Then __changed = (Not Till Is ob) Else __changed = True
        _Till = ob
        If ob Is Nothing Then
            _tillno = Nothing
        Else
            If Not _tillno Is Nothing AndAlso _tillno = ob.__primarykey Then __changed = False Else _tillno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("tillno")
        End If
    End Sub
	
	''' <summary>
	''' Total excluding tax. No other field is derived from it in this class.
	''' </summary>
	Private _totalex As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property totalex() As Decimal
        Get
            Return _totalex
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("totalex", value)
            If _totalex <> value Then
                __changed = True
            End If

            If __changed Then
                _totalex = value
                PropertyHasChanged("totalex")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Total including tax, stored independently. A mismatch with totalex plus taxtotal is not
	''' detected here.
	''' </summary>
	Private _totalinc As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property totalinc() As Decimal
        Get
            Return _totalinc
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("totalinc", value)
            If _totalinc <> value Then
                __changed = True
            End If

            If __changed Then
                _totalinc = value
                PropertyHasChanged("totalinc")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable transaction date, separate from creditnotedate. This class never copies one into
	''' the other.
	''' </summary>
	Private _transactiondate As Date?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property transactiondate() As Date?
        Get
            Return _transactiondate
        End Get
        Set(ByVal value As Date?)
            Dim __changed = False
            value = PropertyModify("transactiondate", value)
            If Not value Is Nothing Then
                If Not value.Equals(_transactiondate) Then
                    __changed = True
                End If
            ElseIf Not _transactiondate Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _transactiondate = value
                PropertyHasChanged("transactiondate")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable key to C_Tax_System. It is validated only when a context is attached and not
	''' loading.
	''' </summary>
	Private _taxsystemno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property taxsystemno() As Integer?
        Get
            Return _taxsystemno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("taxsystemno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_taxsystemno) Then
                    __changed = True
                End If
            ElseIf Not _taxsystemno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Tax-system ids use the same existence check. A failure reports "C_TAX_SYSTEM
                ' #id".
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Common.C_Tax_System)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Taxsystem = Nothing
                _taxsystemno = value
                PropertyHasChanged("taxsystemno")
            End If

        End Set
    End Property
	
	Private _Taxsystem As melredor.Common.C_Tax_System = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Taxsystem() As melredor.Common.C_Tax_System
        Get
            If Not _taxsystemno.HasValue Then Return Nothing
            If _Taxsystem Is Nothing Then
                If Me.__AutoLoad Then
                    loadTaxsystem()
                Else
                    Throw New Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
                End If
            End If

            Return _Taxsystem
        End Get
    End Property
	
	Public ReadOnly Property taxsystemno_NiceID() As String
        Get
            If Not taxsystemno.HasValue Then Return Nothing
            Return taxsystemno.ToString()
        End Get
    End Property
	
	Public Function isloadedTaxsystem() As Boolean
        If _Taxsystem Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadTaxsystem()
        _Taxsystem = Nothing
    End Sub
	
	''' <summary>
	''' Loads the tax system by key. cached:=True routes through LoadCached.
	''' </summary>
	Public Sub loadTaxsystem(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadTaxsystem")
        End If
        If Not _taxsystemno.HasValue Then _Taxsystem = Nothing : Exit Sub

        If Not _Taxsystem Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Taxsystem Is Nothing Then
                'do nothing & fall through
            ElseIf _Taxsystem.__primarykey <> _taxsystemno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Taxsystem = ctx.LoadCached(Of melredor.Common.C_Tax_System)(_taxsystemno)
        Else
            _Taxsystem = ctx.Load(Of melredor.Common.C_Tax_System)(_taxsystemno)
        End If
    End Sub
	
	''' <summary>
	''' Links a tax-system object. Its key is converted with Convert.ToInt32, so a non-integer key
	''' type still becomes an Integer id if convertible.
	''' </summary>
	Public Sub setTaxsystem(ByVal ob As melredor.Common.C_Tax_System)
        Dim __changed As Boolean
        If isloadedTaxsystem() Then __changed = (Not Taxsystem Is ob) Else __changed = True
        _Taxsystem = ob
        If ob Is Nothing Then
            _taxsystemno = Nothing
        Else
            If Not _taxsystemno Is Nothing AndAlso _taxsystemno = ob.__primarykey Then __changed = False Else _taxsystemno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("taxsystemno")
        End If
    End Sub
	
	''' <summary>
	''' Discount as an amount. It shares the currency-style (12, 2) bounds with the other Decimal
	''' columns.
	''' </summary>
	Private _discount_amount As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property discount_amount() As Decimal
        Get
            Return _discount_amount
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("discount_amount", value)
            If _discount_amount <> value Then
                __changed = True
            End If

            If __changed Then
                _discount_amount = value
                PropertyHasChanged("discount_amount")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Discount as a percentage, yet bounded by the same (12, 2) limits as the money columns; no 0
	''' to 100 range is enforced here.
	''' </summary>
	Private _discount_percent As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property discount_percent() As Decimal
        Get
            Return _discount_percent
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("discount_percent", value)
            If _discount_percent <> value Then
                __changed = True
            End If

            If __changed Then
                _discount_percent = value
                PropertyHasChanged("discount_percent")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Sum of line-level discounts, stored rather than computed. Nothing here adds up any lines.
	''' </summary>
	Private _total_discount_line As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property total_discount_line() As Decimal
        Get
            Return _total_discount_line
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("total_discount_line", value)
            If _total_discount_line <> value Then
                __changed = True
            End If

            If __changed Then
                _total_discount_line = value
                PropertyHasChanged("total_discount_line")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Total discount amount, stored independently of discount_amount and total_discount_line.
	''' </summary>
	Private _total_discount_amt As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property total_discount_amt() As Decimal
        Get
            Return _total_discount_amt
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("total_discount_amt", value)
            If _total_discount_amt <> value Then
                __changed = True
            End If

            If __changed Then
                _total_discount_amt = value
                PropertyHasChanged("total_discount_amt")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Total discount percentage, bounded like the amounts rather than by a percentage range.
	''' </summary>
	Private _total_discount_perc As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property total_discount_perc() As Decimal
        Get
            Return _total_discount_perc
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("total_discount_perc", value)
            If _total_discount_perc <> value Then
                __changed = True
            End If

            If __changed Then
                _total_discount_perc = value
                PropertyHasChanged("total_discount_perc")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Tax portion of the amount due, clamped like due but not derived from it.
	''' </summary>
	Private _due_vat As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property due_vat() As Decimal
        Get
            Return _due_vat
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("due_vat", value)
            If _due_vat <> value Then
                __changed = True
            End If

            If __changed Then
                _due_vat = value
                PropertyHasChanged("due_vat")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable key of the Stock_Warehouse that receives the stock. It lives in the Stock
	''' namespace, unlike the other lookups here.
	''' </summary>
	Private _receiving_warehouseno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property receiving_warehouseno() As Integer?
        Get
            Return _receiving_warehouseno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("receiving_warehouseno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_receiving_warehouseno) Then
                    __changed = True
                End If
            ElseIf Not _receiving_warehouseno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Warehouse ids are checked against Stock_Warehouse. A failure reports
                ' "STOCK_WAREHOUSE #id".
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Receiving_Warehouse = Nothing
                _receiving_warehouseno = value
                PropertyHasChanged("receiving_warehouseno")
            End If

        End Set
    End Property
	
	Private _Receiving_Warehouse As melredor.Stock.Stock_Warehouse = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Receiving_Warehouse() As melredor.Stock.Stock_Warehouse
        Get
            If Not _receiving_warehouseno.HasValue Then Return Nothing
            If _Receiving_Warehouse Is Nothing Then
                If Me.__AutoLoad Then
                    loadReceiving_Warehouse()
                Else
                    Throw New Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
                End If
            End If

            Return _Receiving_Warehouse
        End Get
    End Property
	
	Public ReadOnly Property receiving_warehouseno_NiceID() As String
        Get
            If Not receiving_warehouseno.HasValue Then Return Nothing
            Return receiving_warehouseno.ToString()
        End Get
    End Property
	
	Public Function isloadedReceiving_Warehouse() As Boolean
        If _Receiving_Warehouse Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadReceiving_Warehouse()
        _Receiving_Warehouse = Nothing
    End Sub
	
	''' <summary>
	''' Loads the receiving warehouse. A cached object keyed to the current id is reused unless
	''' reload is True.
	''' </summary>
	Public Sub loadReceiving_Warehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadReceiving_Warehouse")
        End If
        If Not _receiving_warehouseno.HasValue Then _Receiving_Warehouse = Nothing : Exit Sub

        If Not _Receiving_Warehouse Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Receiving_Warehouse Is Nothing Then
                'do nothing & fall through
            ElseIf _Receiving_Warehouse.__primarykey <> _receiving_warehouseno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Receiving_Warehouse = ctx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
        Else
            _Receiving_Warehouse = ctx.Load(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
        End If
    End Sub
	
	''' <summary>
	''' Example: receiving_warehouseno 2 with warehouse W cached; setReceiving_Warehouse(W) again.
	''' The same reference makes __changed False, the ids match as well, and nothing is raised.
	''' </summary>
	Public Sub setReceiving_Warehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
        Dim __changed As Boolean
        If isloadedReceiving_Warehouse() Then __changed = (Not Receiving_Warehouse Is ob) Else __changed = True
        _Receiving_Warehouse = ob
        If ob Is Nothing Then
            _receiving_warehouseno = Nothing
        Else
            If Not _receiving_warehouseno Is Nothing AndAlso _receiving_warehouseno = ob.__primarykey Then __changed = False Else _receiving_warehouseno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("receiving_warehouseno")
        End If
    End Sub
	
	''' <summary>
	''' Nullable key to C_Projects, with the usual zero folding and optional existence check.
	''' </summary>
	Private _projectno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property projectno() As Integer?
        Get
            Return _projectno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("projectno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_projectno) Then
                    __changed = True
                End If
            ElseIf Not _projectno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Project ids are verified only when __checkForeignExists is set and the context
                ' is not loading.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If

        End Set
    End Property
	
	Private _Project As melredor.Common.C_Projects = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Project() As melredor.Common.C_Projects
        Get
            If Not _projectno.HasValue Then Return Nothing
            If _Project Is Nothing Then
                If Me.__AutoLoad Then
                    loadProject()
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If

            Return _Project
        End Get
    End Property
	
	Public ReadOnly Property projectno_NiceID() As String
        Get
            If Not projectno.HasValue Then Return Nothing
            Return projectno.ToString()
        End Get
    End Property
	
	Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadProject()
        _Project = Nothing
    End Sub
	
	''' <summary>
	''' Loads the project for projectno and leaves the cache empty when projectno is Nothing.
	''' </summary>
	Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadProject")
        End If
        If Not _projectno.HasValue Then _Project = Nothing : Exit Sub

        If Not _Project Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Project Is Nothing Then
                'do nothing & fall through
            ElseIf _Project.__primarykey <> _projectno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Project = ctx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
        Else
            _Project = ctx.Load(Of melredor.Common.C_Projects)(_projectno)
        End If
    End Sub
	
	''' <summary>
	''' Sets project object and id together without going through the projectno setter. No
	''' PropertyModify or existence check runs on this path.
	''' </summary>
	Public Sub setProject(ByVal ob As melredor.Common.C_Projects)
        Dim __changed As Boolean
        If isloadedProject() Then __changed = (Not Project Is ob) Else __changed = True
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        Else
            If Not _projectno Is Nothing AndAlso _projectno = ob.__primarykey Then __changed = False Else _projectno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("projectno")
        End If
    End Sub
	
	''' <summary>
	''' Free reference text capped at 40 characters.
	''' </summary>
	Private _reference As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' For example, a 45-character reference keeps its first 40 characters, and the cut
            ' forces notification.
            If Not value Is Nothing AndAlso value.Length > 40 Then value = value.Substring(0, 40) : __changed = True
            value = PropertyModify("reference", value)
            If Not value Is Nothing Then
                If Not value.Equals(_reference) Then
                    __changed = True
                End If
            ElseIf Not _reference Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _reference = value
                PropertyHasChanged("reference")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable key to C_Currency. Changing it does not touch currency_roe_default.
	''' </summary>
	Private _currencyno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property currencyno() As Integer?
        Get
            Return _currencyno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("currencyno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_currencyno) Then
                    __changed = True
                End If
            ElseIf Not _currencyno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Currency ids are checked against C_Currency. A failure reports "C_CURRENCY #id".
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Common.C_Currency)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Currency = Nothing
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If

        End Set
    End Property
	
	Private _Currency As melredor.Common.C_Currency = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Currency() As melredor.Common.C_Currency
        Get
            If Not _currencyno.HasValue Then Return Nothing
            If _Currency Is Nothing Then
                If Me.__AutoLoad Then
                    loadCurrency()
                Else
                    Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                End If
            End If

            Return _Currency
        End Get
    End Property
	
	Public ReadOnly Property currencyno_NiceID() As String
        Get
            If Not currencyno.HasValue Then Return Nothing
            Return currencyno.ToString()
        End Get
    End Property
	
	Public Function isloadedCurrency() As Boolean
        If _Currency Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadCurrency()
        _Currency = Nothing
    End Sub
	
	''' <summary>
	''' Loads the currency row. The early exit relies on the cached row's __primarykey comparing
	''' equal to _currencyno.
	''' </summary>
	Public Sub loadCurrency(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCurrency")
        End If
        If Not _currencyno.HasValue Then _Currency = Nothing : Exit Sub

        If Not _Currency Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Currency Is Nothing Then
                'do nothing & fall through
            ElseIf _Currency.__primarykey <> _currencyno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Currency = ctx.LoadCached(Of melredor.Common.C_Currency)(_currencyno)
        Else
            _Currency = ctx.Load(Of melredor.Common.C_Currency)(_currencyno)
        End If
    End Sub
	
	''' <summary>
	''' Example: currencyno Nothing and setCurrency(Nothing) with no cache. __changed starts True
	''' and stays True, so currencyno is reported even though it was already Nothing.
	''' </summary>
	Public Sub setCurrency(ByVal ob As melredor.Common.C_Currency)
        Dim __changed As Boolean
        If isloadedCurrency() Then __changed = (Not Currency Is ob) Else __changed = True
        _Currency = ob
        If ob Is Nothing Then
            _currencyno = Nothing
        Else
            If Not _currencyno Is Nothing AndAlso _currencyno = ob.__primarykey Then __changed = False Else _currencyno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("currencyno")
        End If
    End Sub
	
	''' <summary>
	''' Default exchange-rate value, limited to the same scale-2 bounds as the money columns.
	''' Nothing here ties it to the currency chosen in currencyno.
	''' </summary>
	Private _currency_roe_default As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property currency_roe_default() As Decimal
        Get
            Return _currency_roe_default
        End Get
        Set(ByVal value As Decimal)
            Dim __changed = False
            ' Because the bounds are scale 2, this setter treats the rate like a money amount. The
            ' clamp itself does not round extra decimals.
            If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            value = PropertyModify("currency_roe_default", value)
            If _currency_roe_default <> value Then
                __changed = True
            End If

            If __changed Then
                _currency_roe_default = value
                PropertyHasChanged("currency_roe_default")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable date of the e-mail send. Only the setter and the loaders write it.
	''' </summary>
	Private _sent_email_date As Date?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property sent_email_date() As Date?
        Get
            Return _sent_email_date
        End Get
        Set(ByVal value As Date?)
            Dim __changed = False
            value = PropertyModify("sent_email_date", value)
            If Not value Is Nothing Then
                If Not value.Equals(_sent_email_date) Then
                    __changed = True
                End If
            ElseIf Not _sent_email_date Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _sent_email_date = value
                PropertyHasChanged("sent_email_date")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Identifier text capped at 64 characters. This setter performs no uniqueness or format check.
	''' </summary>
	Private _unique_id As String

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property unique_id() As String
        Get
            Return _unique_id
        End Get
        Set(ByVal value As String)
            Dim __changed = False
            ' A 70-character id keeps its first 64, so two inputs that differ only after position
            ' 64 are stored identically.
            If Not value Is Nothing AndAlso value.Length > 64 Then value = value.Substring(0, 64) : __changed = True
            value = PropertyModify("unique_id", value)
            If Not value Is Nothing Then
                If Not value.Equals(_unique_id) Then
                    __changed = True
                End If
            ElseIf Not _unique_id Is Nothing Then
                __changed = True
            End If

            If __changed Then
                _unique_id = value
                PropertyHasChanged("unique_id")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Nullable key to the Dbmasteraddress used for billing, validated like the other foreign keys.
	''' </summary>
	Private _customer_billing_addressno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property customer_billing_addressno() As Integer?
        Get
            Return _customer_billing_addressno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("customer_billing_addressno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_customer_billing_addressno) Then
                    __changed = True
                End If
            ElseIf Not _customer_billing_addressno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Billing-address ids are checked only for existence, not that the address belongs
                ' to the customer in custno.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmasteraddress)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Customer_Billing_Address = Nothing
                _customer_billing_addressno = value
                PropertyHasChanged("customer_billing_addressno")
            End If

        End Set
    End Property
	
	''' <summary>
	''' Cached billing-address row, separate from the delivery-address cache even when both ids are
	''' equal.
	''' </summary>
	Private _Customer_Billing_Address As melredor.Customer.Dbmasteraddress = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Customer_Billing_Address() As melredor.Customer.Dbmasteraddress
        Get
            If Not _customer_billing_addressno.HasValue Then Return Nothing
            If _Customer_Billing_Address Is Nothing Then
                If Me.__AutoLoad Then
                    loadCustomer_Billing_Address()
                Else
                    Throw New Exception("Attempted to access Customer_Billing_Address before calling loadCustomer_Billing_Address [DBMASTERADDRESS]")
                End If
            End If

            Return _Customer_Billing_Address
        End Get
    End Property
	
	Public ReadOnly Property customer_billing_addressno_NiceID() As String
        Get
            If Not customer_billing_addressno.HasValue Then Return Nothing
            Return customer_billing_addressno.ToString()
        End Get
    End Property
	
	Public Function isloadedCustomer_Billing_Address() As Boolean
        If _Customer_Billing_Address Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadCustomer_Billing_Address()
        _Customer_Billing_Address = Nothing
    End Sub
	
	''' <summary>
	''' Loads the billing address. A missing context is ignored under __AutoLoad and raised
	''' otherwise.
	''' </summary>
	Public Sub loadCustomer_Billing_Address(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCustomer_Billing_Address")
        End If
        If Not _customer_billing_addressno.HasValue Then _Customer_Billing_Address = Nothing : Exit Sub

        If Not _Customer_Billing_Address Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Customer_Billing_Address Is Nothing Then
                'do nothing & fall through
            ElseIf _Customer_Billing_Address.__primarykey <> _customer_billing_addressno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Customer_Billing_Address = ctx.LoadCached(Of melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
        Else
            _Customer_Billing_Address = ctx.Load(Of melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
        End If
    End Sub
	
	''' <summary>
	''' Sets the billing-address object and id together. Notification uses the name
	''' customer_billing_addressno.
	''' </summary>
	Public Sub setCustomer_Billing_Address(ByVal ob As melredor.Customer.Dbmasteraddress)
        Dim __changed As Boolean
        If isloadedCustomer_Billing_Address() Then __changed = (Not Customer_Billing_Address Is ob) Else __changed = True
        _Customer_Billing_Address = ob
        If ob Is Nothing Then
            _customer_billing_addressno = Nothing
        Else
            If Not _customer_billing_addressno Is Nothing AndAlso _customer_billing_addressno = ob.__primarykey Then __changed = False Else _customer_billing_addressno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("customer_billing_addressno")
        End If
    End Sub
	
	''' <summary>
	''' Nullable key to the Dbmasteraddress used for delivery. It may hold the same id as the
	''' billing key; each keeps its own cache and its own existence check.
	''' </summary>
	Private _customer_delivery_addressno As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property customer_delivery_addressno() As Integer?
        Get
            Return _customer_delivery_addressno
        End Get
        Set(ByVal value As Integer?)
            Dim __changed = False
            If value = 0 Then value = CType(Nothing, Integer?)
            value = PropertyModify("customer_delivery_addressno", value)
            If Not value Is Nothing Then
                If Not value.Equals(_customer_delivery_addressno) Then
                    __changed = True
                End If
            ElseIf Not _customer_delivery_addressno Is Nothing Then
                __changed = True
            End If

            If __changed Then
                ' Delivery-address ids use the same DBMASTERADDRESS check and message as the
                ' billing key.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists _
          AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmasteraddress)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Inv_Creditnote]", value))
                End If

                Me._Customer_Delivery_Address = Nothing
                _customer_delivery_addressno = value
                PropertyHasChanged("customer_delivery_addressno")
            End If

        End Set
    End Property
	
	Private _Customer_Delivery_Address As melredor.Customer.Dbmasteraddress = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Customer_Delivery_Address() As melredor.Customer.Dbmasteraddress
        Get
            If Not _customer_delivery_addressno.HasValue Then Return Nothing
            If _Customer_Delivery_Address Is Nothing Then
                If Me.__AutoLoad Then
                    loadCustomer_Delivery_Address()
                Else
                    Throw New Exception("Attempted to access Customer_Delivery_Address before calling loadCustomer_Delivery_Address [DBMASTERADDRESS]")
                End If
            End If

            Return _Customer_Delivery_Address
        End Get
    End Property
	
	Public ReadOnly Property customer_delivery_addressno_NiceID() As String
        Get
            If Not customer_delivery_addressno.HasValue Then Return Nothing
            Return customer_delivery_addressno.ToString()
        End Get
    End Property
	
	Public Function isloadedCustomer_Delivery_Address() As Boolean
        If _Customer_Delivery_Address Is Nothing Then Return False
        Return True
    End Function
	
	Public Sub unloadCustomer_Delivery_Address()
        _Customer_Delivery_Address = Nothing
    End Sub
	
	''' <summary>
	''' Loads the delivery address with the same reuse and reload rules as the billing loader.
	''' </summary>
	Public Sub loadCustomer_Delivery_Address(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCustomer_Delivery_Address")
        End If
        If Not _customer_delivery_addressno.HasValue Then _Customer_Delivery_Address = Nothing : Exit Sub

        If Not _Customer_Delivery_Address Is Nothing Then
            If reload Then
                'do nothing & fall through
            ElseIf _Customer_Delivery_Address Is Nothing Then
                'do nothing & fall through
            ElseIf _Customer_Delivery_Address.__primarykey <> _customer_delivery_addressno Then
                'do nothing & fall through
            Else
                Exit Sub
            End If
        End If

        If cached Then
            _Customer_Delivery_Address = ctx.LoadCached(Of melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
        Else
            _Customer_Delivery_Address = ctx.Load(Of melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
        End If
    End Sub
	
	''' <summary>
	''' Example: delivery id 8 with no cache, then setCustomer_Delivery_Address given an object
	''' keyed 8. __changed starts True, the ids match, so the object is cached silently.
	''' </summary>
	Public Sub setCustomer_Delivery_Address(ByVal ob As melredor.Customer.Dbmasteraddress)
        Dim __changed As Boolean
        If isloadedCustomer_Delivery_Address() Then __changed = (Not Customer_Delivery_Address Is ob) Else __changed = True
        _Customer_Delivery_Address = ob
        If ob Is Nothing Then
            _customer_delivery_addressno = Nothing
        Else
            If Not _customer_delivery_addressno Is Nothing AndAlso _customer_delivery_addressno = ob.__primarykey Then __changed = False Else _customer_delivery_addressno = System.Convert.ToInt32(ob.__primarykey) : __changed = True
        End If

        If __changed Then
            PropertyHasChanged("customer_delivery_addressno")
        End If
    End Sub

	#End Region

    ''' <summary>
    ''' Builds a fresh name-to-type map on every call. It lists each column with its CLR type and
    ''' adds an entry for each navigation name, typed as the nullable id. The map is passed to
    ''' SanitizeDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)

        ' The capacity of 45 is only a starting size. The 58 entries added below make the
        ' dictionary grow as needed.
        Dim dic = New Dictionary(Of String, Type)(45)
        dic("creditnoteno") = GetType(Integer)
        dic("amount_cash") = GetType(Decimal)
        dic("amount_cheque") = GetType(Decimal)
        dic("amount_onaccount") = GetType(Decimal)
        dic("amount_creditcard") = GetType(Decimal)
        dic("amount_debitcard") = GetType(Decimal)
        dic("amount_directbank") = GetType(Decimal)
        dic("amount_other") = GetType(Decimal)
        dic("auditno") = GetType(System.Nullable(Of Integer))
        ' Navigation names such as Audit are listed with the id's type, Nullable(Of Integer), not
        ' with the entity type.
        dic("Audit") = GetType(System.Nullable(Of Integer))
        dic("branchno") = GetType(System.Nullable(Of Integer))
        dic("Branch") = GetType(System.Nullable(Of Integer))
        dic("chequeno") = GetType(String)
        dic("creditnotedate") = GetType(System.Nullable(Of Date))
        dic("creditnotetype") = GetType(String)
        dic("custno") = GetType(System.Nullable(Of Integer))
        dic("Cust") = GetType(System.Nullable(Of Integer))
        dic("customer_address") = GetType(String)
        dic("customer_name") = GetType(String)
        dic("customer_vatno") = GetType(String)
        dic("due") = GetType(Decimal)
        dic("edit_date") = GetType(System.Nullable(Of Date))
        ' The editor column is listed as edit_user, matching the dictionary and reader key.
        ' Edit_User is a separate entry because the default string comparer is case-sensitive.
        dic("edit_user") = GetType(System.Nullable(Of Integer))
        dic("Edit_User") = GetType(System.Nullable(Of Integer))
        dic("empno") = GetType(System.Nullable(Of Integer))
        dic("Emp") = GetType(System.Nullable(Of Integer))
        dic("invoiceno") = GetType(System.Nullable(Of Integer))
        dic("Invoice") = GetType(System.Nullable(Of Integer))
        dic("note") = GetType(String)
        dic("rounding") = GetType(Decimal)
        dic("taxtotal") = GetType(Decimal)
        dic("tillno") = GetType(System.Nullable(Of Integer))
        dic("Till") = GetType(System.Nullable(Of Integer))
        dic("totalex") = GetType(Decimal)
        dic("totalinc") = GetType(Decimal)
        dic("transactiondate") = GetType(System.Nullable(Of Date))
        dic("taxsystemno") = GetType(System.Nullable(Of Integer))
        dic("Taxsystem") = GetType(System.Nullable(Of Integer))
        dic("discount_amount") = GetType(Decimal)
        dic("discount_percent") = GetType(Decimal)
        dic("total_discount_line") = GetType(Decimal)
        dic("total_discount_amt") = GetType(Decimal)
        dic("total_discount_perc") = GetType(Decimal)
        dic("due_vat") = GetType(Decimal)
        dic("receiving_warehouseno") = GetType(System.Nullable(Of Integer))
        dic("Receiving_Warehouse") = GetType(System.Nullable(Of Integer))
        dic("projectno") = GetType(System.Nullable(Of Integer))
        dic("Project") = GetType(System.Nullable(Of Integer))
        dic("reference") = GetType(String)
        dic("currencyno") = GetType(System.Nullable(Of Integer))
        dic("Currency") = GetType(System.Nullable(Of Integer))
        dic("currency_roe_default") = GetType(Decimal)
        dic("sent_email_date") = GetType(System.Nullable(Of Date))
        dic("unique_id") = GetType(String)
        dic("customer_billing_addressno") = GetType(System.Nullable(Of Integer))
        dic("Customer_Billing_Address") = GetType(System.Nullable(Of Integer))
        dic("customer_delivery_addressno") = GetType(System.Nullable(Of Integer))
        dic("Customer_Delivery_Address") = GetType(System.Nullable(Of Integer))
        Return dic
    End Function

    ''' <summary>
    ''' Public entry point that applies the shared SanitizeDictionary helper with this class's field
    ''' map. A new map is built per call.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies values from a dictionary straight into the backing fields. No setter runs, so there
    ''' is no clamping, truncation, zero folding, PropertyModify call, existence check or change
    ''' notification. Cached navigation objects are not cleared even when their id changes. Absent
    ''' keys leave their field untouched, which allows partial updates.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Sanitising is optional and replaces dict with the helper's result before any field is
        ' read.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One variable serves every TryGetValue. Each successful lookup overwrites it and a failed
        ' lookup skips its branch, so no value carries from one key to the next.
        Dim val As Object = Nothing
        If dict.TryGetValue("creditnoteno", val) Then
            ' DBNull.Value maps to Nothing, which for value-type fields means their default: 0 for
            ' the key, 0D for the Decimal columns, and no value for the nullable ones.
            If val Is DBNull.Value Then
                _creditnoteno = Nothing
            Else
                ' CInt converts boxed numbers of other types and numeric strings; for example, a
                ' boxed Long 12 and the string "12" both give 12.
                _creditnoteno = CInt(val)
            End If
        End If

        If dict.TryGetValue("amount_cash", val) Then
            If val Is DBNull.Value Then
                _amount_cash = Nothing
            Else
                ' CDec accepts any numeric type or numeric string. An amount outside the setter's
                ' bounds is stored as it is.
                _amount_cash = CDec(val)
            End If
        End If

        If dict.TryGetValue("amount_cheque", val) Then
            If val Is DBNull.Value Then
                _amount_cheque = Nothing
            Else
                _amount_cheque = CDec(val)
            End If
        End If

        If dict.TryGetValue("amount_onaccount", val) Then
            If val Is DBNull.Value Then
                _amount_onaccount = Nothing
            Else
                _amount_onaccount = CDec(val)
            End If
        End If

        If dict.TryGetValue("amount_creditcard", val) Then
            If val Is DBNull.Value Then
                _amount_creditcard = Nothing
            Else
                _amount_creditcard = CDec(val)
            End If
        End If

        If dict.TryGetValue("amount_debitcard", val) Then
            If val Is DBNull.Value Then
                _amount_debitcard = Nothing
            Else
                _amount_debitcard = CDec(val)
            End If
        End If

        If dict.TryGetValue("amount_directbank", val) Then
            If val Is DBNull.Value Then
                _amount_directbank = Nothing
            Else
                _amount_directbank = CDec(val)
            End If
        End If

        If dict.TryGetValue("amount_other", val) Then
            If val Is DBNull.Value Then
                _amount_other = Nothing
            Else
                _amount_other = CDec(val)
            End If
        End If

        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' DirectCast only unboxes an Integer (or nullable Integer). A boxed Long or Short
                ' with the same number throws InvalidCastException, unlike the CInt used for the
                ' key. A 0 is stored as 0 rather than folded to Nothing.
                _auditno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("chequeno", val) Then
            If val Is DBNull.Value Then
                _chequeno = Nothing
            Else
                ' CStr stores the text at full length; a 30-character cheque number is not cut to
                ' 20 here.
                _chequeno = CStr(val)
            End If
        End If

        If dict.TryGetValue("creditnotedate", val) Then
            If val Is DBNull.Value Then
                _creditnotedate = Nothing
            Else
                ' DirectCast needs a boxed Date. A date supplied as a string throws
                ' InvalidCastException instead of being parsed.
                _creditnotedate = DirectCast(val, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("creditnotetype", val) Then
            If val Is DBNull.Value Then
                _creditnotetype = Nothing
            Else
                _creditnotetype = CStr(val)
            End If
        End If

        If dict.TryGetValue("custno", val) Then
            If val Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("customer_address", val) Then
            If val Is DBNull.Value Then
                _customer_address = Nothing
            Else
                _customer_address = CStr(val)
            End If
        End If

        If dict.TryGetValue("customer_name", val) Then
            If val Is DBNull.Value Then
                _customer_name = Nothing
            Else
                _customer_name = CStr(val)
            End If
        End If

        If dict.TryGetValue("customer_vatno", val) Then
            If val Is DBNull.Value Then
                _customer_vatno = Nothing
            Else
                _customer_vatno = CStr(val)
            End If
        End If

        If dict.TryGetValue("due", val) Then
            If val Is DBNull.Value Then
                _due = Nothing
            Else
                _due = CDec(val)
            End If
        End If

        If dict.TryGetValue("edit_date", val) Then
            If val Is DBNull.Value Then
                _edit_date = Nothing
            Else
                _edit_date = DirectCast(val, System.Nullable(Of Date))
            End If
        End If

        ' The editor id is read from the key edit_user, the same key _ToDictionary writes, while
        ' the field is _edit_userno.
        If dict.TryGetValue("edit_user", val) Then
            If val Is DBNull.Value Then
                _edit_userno = Nothing
            Else
                _edit_userno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("empno", val) Then
            If val Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("invoiceno", val) Then
            If val Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("note", val) Then
            If val Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CStr(val)
            End If
        End If

        If dict.TryGetValue("rounding", val) Then
            If val Is DBNull.Value Then
                _rounding = Nothing
            Else
                _rounding = CDec(val)
            End If
        End If

        If dict.TryGetValue("taxtotal", val) Then
            If val Is DBNull.Value Then
                _taxtotal = Nothing
            Else
                _taxtotal = CDec(val)
            End If
        End If

        If dict.TryGetValue("tillno", val) Then
            If val Is DBNull.Value Then
                _tillno = Nothing
            Else
                _tillno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("totalex", val) Then
            If val Is DBNull.Value Then
                _totalex = Nothing
            Else
                _totalex = CDec(val)
            End If
        End If

        If dict.TryGetValue("totalinc", val) Then
            If val Is DBNull.Value Then
                _totalinc = Nothing
            Else
                _totalinc = CDec(val)
            End If
        End If

        If dict.TryGetValue("transactiondate", val) Then
            If val Is DBNull.Value Then
                _transactiondate = Nothing
            Else
                _transactiondate = DirectCast(val, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("taxsystemno", val) Then
            If val Is DBNull.Value Then
                _taxsystemno = Nothing
            Else
                _taxsystemno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("discount_amount", val) Then
            If val Is DBNull.Value Then
                _discount_amount = Nothing
            Else
                _discount_amount = CDec(val)
            End If
        End If

        If dict.TryGetValue("discount_percent", val) Then
            If val Is DBNull.Value Then
                _discount_percent = Nothing
            Else
                _discount_percent = CDec(val)
            End If
        End If

        If dict.TryGetValue("total_discount_line", val) Then
            If val Is DBNull.Value Then
                _total_discount_line = Nothing
            Else
                _total_discount_line = CDec(val)
            End If
        End If

        If dict.TryGetValue("total_discount_amt", val) Then
            If val Is DBNull.Value Then
                _total_discount_amt = Nothing
            Else
                _total_discount_amt = CDec(val)
            End If
        End If

        If dict.TryGetValue("total_discount_perc", val) Then
            If val Is DBNull.Value Then
                _total_discount_perc = Nothing
            Else
                _total_discount_perc = CDec(val)
            End If
        End If

        If dict.TryGetValue("due_vat", val) Then
            If val Is DBNull.Value Then
                _due_vat = Nothing
            Else
                _due_vat = CDec(val)
            End If
        End If

        If dict.TryGetValue("receiving_warehouseno", val) Then
            If val Is DBNull.Value Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("projectno", val) Then
            If val Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CStr(val)
            End If
        End If

        If dict.TryGetValue("currencyno", val) Then
            If val Is DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("currency_roe_default", val) Then
            If val Is DBNull.Value Then
                _currency_roe_default = Nothing
            Else
                _currency_roe_default = CDec(val)
            End If
        End If

        If dict.TryGetValue("sent_email_date", val) Then
            If val Is DBNull.Value Then
                _sent_email_date = Nothing
            Else
                _sent_email_date = DirectCast(val, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("unique_id", val) Then
            If val Is DBNull.Value Then
                _unique_id = Nothing
            Else
                _unique_id = CStr(val)
            End If
        End If

        If dict.TryGetValue("customer_billing_addressno", val) Then
            If val Is DBNull.Value Then
                _customer_billing_addressno = Nothing
            Else
                _customer_billing_addressno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("customer_delivery_addressno", val) Then
            If val Is DBNull.Value Then
                _customer_delivery_addressno = Nothing
            Else
                ' Being last, this assignment runs only after every earlier key has been applied.
                ' An exception from any cast leaves the fields before it already updated.
                _customer_delivery_addressno = DirectCast(val, System.Nullable(Of Integer))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Produces the 45 column values keyed by column name, ids only. Navigation objects are never
    ''' included, and the keys match those _FromDictionary reads, so the result can be fed back in.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Here the capacity of 45 matches the number of entries written below.
        Dim dic = New Dictionary(Of String, Object)(45)
        dic("creditnoteno") = _creditnoteno
        dic("amount_cash") = _amount_cash
        dic("amount_cheque") = _amount_cheque
        dic("amount_onaccount") = _amount_onaccount
        dic("amount_creditcard") = _amount_creditcard
        dic("amount_debitcard") = _amount_debitcard
        dic("amount_directbank") = _amount_directbank
        dic("amount_other") = _amount_other
        ' Boxing a nullable with no value yields Nothing, not DBNull.Value, so unlinked keys
        ' appear as Nothing entries. _FromDictionary's DirectCast turns those back into Nothing.
        dic("auditno") = _auditno
        dic("branchno") = _branchno
        dic("chequeno") = _chequeno
        dic("creditnotedate") = _creditnotedate
        dic("creditnotetype") = _creditnotetype
        dic("custno") = _custno
        dic("customer_address") = _customer_address
        dic("customer_name") = _customer_name
        dic("customer_vatno") = _customer_vatno
        dic("due") = _due
        dic("edit_date") = _edit_date
        ' Written under edit_user so it pairs with the key that _FromDictionary and _FromSQLReader
        ' read.
        dic("edit_user") = _edit_userno
        dic("empno") = _empno
        dic("invoiceno") = _invoiceno
        dic("note") = _note
        dic("rounding") = _rounding
        dic("taxtotal") = _taxtotal
        dic("tillno") = _tillno
        dic("totalex") = _totalex
        dic("totalinc") = _totalinc
        dic("transactiondate") = _transactiondate
        dic("taxsystemno") = _taxsystemno
        dic("discount_amount") = _discount_amount
        dic("discount_percent") = _discount_percent
        dic("total_discount_line") = _total_discount_line
        dic("total_discount_amt") = _total_discount_amt
        dic("total_discount_perc") = _total_discount_perc
        dic("due_vat") = _due_vat
        dic("receiving_warehouseno") = _receiving_warehouseno
        dic("projectno") = _projectno
        dic("reference") = _reference
        dic("currencyno") = _currencyno
        dic("currency_roe_default") = _currency_roe_default
        dic("sent_email_date") = _sent_email_date
        dic("unique_id") = _unique_id
        dic("customer_billing_addressno") = _customer_billing_addressno
        dic("customer_delivery_addressno") = _customer_delivery_addressno
        Return dic
    End Function

    ''' <summary>
    ''' Fills fields from the reader's current row, using colidx to map column names to ordinals.
    ''' Columns absent from colidx are skipped, so a narrow SELECT leaves the other fields as they
    ''' were. Like _FromDictionary, it bypasses the setters and leaves cached navigation objects in
    ''' place.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' idx is overwritten by each successful TryGetValue. A failed lookup skips its branch, so
        ' a stale index is never read.
        Dim idx As Integer = 0
        If colidx.TryGetValue("creditnoteno", idx) Then
            ' IsDBNull is tested first because the typed getters are not meant for NULL values.
            ' NULL becomes the field's default or Nothing.
            If reader.IsDBNull(idx) Then
                _creditnoteno = Nothing
            Else
                ' GetInt32 expects a 32-bit integer column. Whether wider or narrower integer
                ' columns convert depends on the data provider.
                _creditnoteno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("amount_cash", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_cash = Nothing
            Else
                ' Only the upper bound is applied, via Math.Min: a value under the maximum passes
                ' unchanged, and the setter's lower bound is not applied here.
                _amount_cash = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("amount_cheque", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_cheque = Nothing
            Else
                _amount_cheque = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("amount_onaccount", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_onaccount = Nothing
            Else
                _amount_onaccount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("amount_creditcard", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_creditcard = Nothing
            Else
                _amount_creditcard = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("amount_debitcard", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_debitcard = Nothing
            Else
                _amount_debitcard = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("amount_directbank", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_directbank = Nothing
            Else
                _amount_directbank = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("amount_other", idx) Then
            If reader.IsDBNull(idx) Then
                _amount_other = Nothing
            Else
                _amount_other = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                ' A NULL audit column becomes Nothing. Any integer, including 0, is kept as read.
                _auditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("chequeno", idx) Then
            If reader.IsDBNull(idx) Then
                _chequeno = Nothing
            Else
                ' Text is taken at its stored length. The 20-character limit of the chequeno
                ' setter is not applied on this path.
                _chequeno = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("creditnotedate", idx) Then
            If reader.IsDBNull(idx) Then
                _creditnotedate = Nothing
            Else
                ' GetDateTime returns the stored date and time, which is placed in the nullable
                ' field as is.
                _creditnotedate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("creditnotetype", idx) Then
            If reader.IsDBNull(idx) Then
                _creditnotetype = Nothing
            Else
                _creditnotetype = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("customer_address", idx) Then
            If reader.IsDBNull(idx) Then
                _customer_address = Nothing
            Else
                _customer_address = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("customer_name", idx) Then
            If reader.IsDBNull(idx) Then
                _customer_name = Nothing
            Else
                _customer_name = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("customer_vatno", idx) Then
            If reader.IsDBNull(idx) Then
                _customer_vatno = Nothing
            Else
                _customer_vatno = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("due", idx) Then
            If reader.IsDBNull(idx) Then
                _due = Nothing
            Else
                _due = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("edit_date", idx) Then
            If reader.IsDBNull(idx) Then
                _edit_date = Nothing
            Else
                _edit_date = reader.GetDateTime(idx)
            End If
        End If

        ' The reader column for the editor is edit_user, consistent with the dictionary methods.
        If colidx.TryGetValue("edit_user", idx) Then
            If reader.IsDBNull(idx) Then
                _edit_userno = Nothing
            Else
                _edit_userno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("invoiceno", idx) Then
            If reader.IsDBNull(idx) Then
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("rounding", idx) Then
            If reader.IsDBNull(idx) Then
                _rounding = Nothing
            Else
                ' Rounding gets the same upper cap as the other Decimal columns, even though such
                ' adjustments are usually small.
                _rounding = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("taxtotal", idx) Then
            If reader.IsDBNull(idx) Then
                _taxtotal = Nothing
            Else
                _taxtotal = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("tillno", idx) Then
            If reader.IsDBNull(idx) Then
                _tillno = Nothing
            Else
                _tillno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("totalex", idx) Then
            If reader.IsDBNull(idx) Then
                _totalex = Nothing
            Else
                _totalex = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("totalinc", idx) Then
            If reader.IsDBNull(idx) Then
                _totalinc = Nothing
            Else
                _totalinc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("transactiondate", idx) Then
            If reader.IsDBNull(idx) Then
                _transactiondate = Nothing
            Else
                _transactiondate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("taxsystemno", idx) Then
            If reader.IsDBNull(idx) Then
                _taxsystemno = Nothing
            Else
                _taxsystemno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("discount_amount", idx) Then
            If reader.IsDBNull(idx) Then
                _discount_amount = Nothing
            Else
                _discount_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("discount_percent", idx) Then
            If reader.IsDBNull(idx) Then
                _discount_percent = Nothing
            Else
                ' The percentage is capped with the same money bound as the amounts.
                _discount_percent = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("total_discount_line", idx) Then
            If reader.IsDBNull(idx) Then
                _total_discount_line = Nothing
            Else
                _total_discount_line = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("total_discount_amt", idx) Then
            If reader.IsDBNull(idx) Then
                _total_discount_amt = Nothing
            Else
                _total_discount_amt = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("total_discount_perc", idx) Then
            If reader.IsDBNull(idx) Then
                _total_discount_perc = Nothing
            Else
                _total_discount_perc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("due_vat", idx) Then
            If reader.IsDBNull(idx) Then
                _due_vat = Nothing
            Else
                _due_vat = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("receiving_warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then
                _projectno = Nothing
            Else
                _projectno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("currencyno", idx) Then
            If reader.IsDBNull(idx) Then
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("currency_roe_default", idx) Then
            If reader.IsDBNull(idx) Then
                _currency_roe_default = Nothing
            Else
                ' The exchange-rate default is capped by the (12, 2) maximum, like the money
                ' columns.
                _currency_roe_default = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("sent_email_date", idx) Then
            If reader.IsDBNull(idx) Then
                _sent_email_date = Nothing
            Else
                _sent_email_date = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("unique_id", idx) Then
            If reader.IsDBNull(idx) Then
                _unique_id = Nothing
            Else
                _unique_id = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("customer_billing_addressno", idx) Then
            If reader.IsDBNull(idx) Then
                _customer_billing_addressno = Nothing
            Else
                _customer_billing_addressno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("customer_delivery_addressno", idx) Then
            If reader.IsDBNull(idx) Then
                _customer_delivery_addressno = Nothing
            Else
                ' This is the last column read. A column missing from colidx simply leaves its
                ' field as set by any earlier load.
                _customer_delivery_addressno = reader.GetInt32(idx)
            End If
        End If

    End Sub
    
End Class

End Namespace
