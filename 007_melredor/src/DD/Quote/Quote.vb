' Maps one row of the QUOTE table, keyed by the integer quoteno, onto an object whose setters
' normalise input before storing it: most strings are cut to their column length, every decimal is
' clamped to its precision and scale, and a nullable integer key given 0 becomes Nothing. Each
' setter passes the value through the inherited PropertyModify, stores it only when it differs
' from the current field, and then calls PropertyHasChanged. Every nullable key has a companion
' cached object that a load method, the auto-loading getter or a set method fills, and that the
' key setter drops whenever the key changes. Rows enter through _FromDictionary or _FromSQLReader
' and leave through _ToDictionary, which all work on the backing fields directly, so none of the
' setter rules run on those paths.
Imports melredor.DD.Common
Imports melredor.DD.Quote
Imports melredor.DD.Employee
Imports melredor.DD.Invoice
Imports melredor.DD.Jobcard_
Imports melredor.DD.Customer


Namespace DD.Quote
''' <summary>
''' Data-contract serializers pick up only members marked DataMember, which here are the column
''' properties. The related objects carry IgnoreDataMember and JsonIgnore, so both data-contract and
''' Newtonsoft JSON output hold the numeric keys but not the loaded objects. A deserialised Quote
''' therefore starts with every related-object cache empty and fills it again through the load
''' methods or auto-loading.
''' </summary>
<System.Serializable><System.Runtime.Serialization.DataContract()>  Public Class Quote
Inherits DDbase

    ''' <summary>
    ''' Returns the fixed table name QUOTE. It carries IgnoreDataMember, so serialised quotes
    ''' contain only row values and not this mapping name.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
           Return "QUOTE"
        End Get
    end property
    
    ''' <summary>
    ''' Exposes quoteno as an untyped key for code that works through the base class without knowing
    ''' the column. The load methods of this class read the same member on the related objects to
    ''' test whether a cached object still matches its key.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return quoteno
        End Get
        set
            ' The setter goes through the quoteno property, so PropertyModify and
            ' PropertyHasChanged run for it as for a normal assignment. CInt rounds a fractional
            ' value to the nearest even integer on a tie, so 2.5 becomes 2 and 3.5 becomes 4, and
            ' a value CInt cannot convert throws before anything is stored.
            quoteno=CInt(value)
        End Set
    End Property
    
    ''' <summary>
    ''' Column name paired with __primarykey; it matches the key quoteno that _FromDictionary,
    ''' _ToDictionary and _FromSQLReader use for the same field, so a rename has to be made in all
    ''' of them together.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() as String
        Get
            Return "quoteno"
        End Get
    End property
    
    ''' <summary>
    ''' Plain decimal text of the key, for example 1042 gives "1042". Unlike the nullable _NiceID
    ''' properties it cannot return Nothing: a quote whose quoteno has never been set gives "0". It
    ''' has no DataMember attribute, so data-contract output leaves it out.
    ''' </summary>
    Public ReadOnly property quoteno_NiceID() as String
        Get
            return quoteno.ToString
        End Get
    End Property
    
    #Region "Properties"
    ''' <summary>
    ''' Integer setter pattern that quotecardtypeno, custom_int_1 and custom_int_2 repeat: the
    ''' incoming value is replaced by what PropertyModify returns, converted with CInt, and stored
    ''' and reported only when it differs from the field. Assigning 7 when the field already holds 7
    ''' writes nothing and raises no change notification.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property quoteno() As integer 
        Get
            Return _quoteno
        End Get
        Set(ByVal Value As integer )
            ' bfound records whether the field must be written. It starts false, so an assignment
            ' that leaves the value as it was touches no state and reports nothing.
            Dim bfound as boolean=false
            ' PropertyModify runs before the comparison, so the compare and the store both use its
            ' result rather than the caller's value. If it returns something CInt cannot convert,
            ' the setter throws before the field changes.
            value=CInt(PropertyModify("quoteno",value))
            If _quoteno <> value Then
                bfound = True
            End If
            if bfound = True then
                _quoteno = value
                ' PropertyHasChanged is called after the field is written, so anything it triggers
                ' already sees the new quoteno.
                PropertyHasChanged("quoteno")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String setter with a 10-character limit. The same shape, with other limits, is used by
    ''' contact, namefetch, nota, nota2, orderno and the two custom_str fields.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property quotepaytype() As String
        Get
            Return _quotepaytype
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            ' Longer input is cut to its first 10 characters before PropertyModify sees it, and
            ' the cut sets bfound at once. So a trimmed value is stored and reported even when it
            ' equals the current one: with "ABCDEFGHIJ" stored, assigning "ABCDEFGHIJK" cuts to
            ' "ABCDEFGHIJ" and still calls PropertyHasChanged.
            if value isnot nothing AndAlso value.length>10 then
                value = value.substring(0,10)
                bfound=true
            End IF
            ' CStr of Nothing stays Nothing, so a null from PropertyModify reaches the null branch
            ' below. The length limit is applied before this call, so whatever string
            ' PropertyModify returns is stored at its own length.
            value=CStr(PropertyModify("quotepaytype",value))
            ' Null and non-null are compared separately because calling Equals on Nothing would
            ' throw. Nothing replacing Nothing counts as unchanged, an empty string replacing
            ' Nothing counts as a change, and String.Equals is ordinal and case-sensitive, so
            ' "cash" replacing "CASH" is a change.
            If value Is nothing then
                If _quotepaytype IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_quotepaytype) Then
                bfound = True
            End if
            if bfound = True then
                _quotepaytype = value
                PropertyHasChanged("quotepaytype")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable foreign-key setter. Every nullable key below repeats this sequence with its own
    ''' table: 0 becomes Nothing, PropertyModify may replace the value, a changed non-null value is
    ''' checked against the referenced table when checks apply, the cached related object is
    ''' dropped, and the key is stored and reported.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property advertno() As System.Nullable(Of Integer )
        Get
            return _advertno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            ' For a Nullable(Of Integer), value=0 yields Nothing when value is Nothing, and If
            ' treats that as False, so only a real 0 is turned into Nothing. Passing 0 therefore
            ' clears the reference exactly as passing Nothing does, and a key of 0 is not stored
            ' through this setter.
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            ' PropertyModify runs after the 0 check, so a 0 that it returns is stored as 0 rather
            ' than turned into Nothing.
            value=CType(PropertyModify("advertno",value),System.Nullable(Of Integer))
            ' Nullable Equals compares the wrapped numbers and treats Nothing as unequal to any
            ' number. 5 replacing 5 is no change, while Nothing replacing 5 and 5 replacing
            ' Nothing are both changes.
            If value Is nothing Then
                If _advertno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_advertno) Then
                bfound = True
            End If
            if bfound = True then
                ' The existence lookup runs only when a context is attached, the new value is a
                ' real key, the context is not loading, and __checkForeignExists is on; clearing
                ' the key to Nothing never queries. A missing QUOTEADVERT row throws
                ' DatabaseNotFoundException before any field changes, so the old key and the
                ' cached object survive a failed assignment.
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    If Not _ddx.Exists(Of melredor.Quote.Quoteadvert)(value) Then Throw New DatabaseNotFoundException(String.Format("QUOTEADVERT #{0} Does Not Exist In Database [Quote]", value))
                End If
                ' The cached object is dropped before the key changes, so the next Advert access
                ' or loadAdvert call fetches the row for the new key instead of returning the
                ' object that belonged to the old one.
                _Advert = Nothing
                _advertno = value
                PropertyHasChanged("advertno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Lazy accessor. With no key it returns Nothing without touching the context; with a key but
    ''' nothing cached it calls loadAdvert when __AutoLoad is on and throws when it is off, so
    ''' callers that disable auto-loading must call loadAdvert before reading this property.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Advert() As melredor.Quote.Quoteadvert
        Get
            If Not _advertno.HasValue Then Return Nothing
            If _Advert Is Nothing Then
                If __AutoLoad Then
                    ' When __AutoLoad is on but no context is attached, loadAdvert returns without
                    ' loading, and this getter then returns Nothing even though advertno holds a
                    ' value.
                    loadAdvert()
                Else
                    Throw New System.Exception("Attempted to access Advert before calling loadAdvert [QUOTEADVERT]")
                End If
            End If
            return _Advert
        End Get
    End Property
    
    ''' <summary>
    ''' Returns Nothing for an empty key and otherwise the number as text, for example 12 gives
    ''' "12". It reads through the advertno property rather than the field, so a subclass override
    ''' of advertno is honoured.
    ''' </summary>
    Public ReadOnly property advertno_NiceID() as String
        Get
            If Not advertno.HasValue Then Return Nothing
            Dim t = advertno
            return t.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached. It does not compare that object's key with
    ''' advertno, which is the test loadAdvert makes before skipping a fetch.
    ''' </summary>
    Public Function isloadedAdvert() As Boolean
            If _Advert Is Nothing Then Return False
            return True
            End Function


        ''' <summary>
        ''' Drops the cached object but keeps the key, so the next Advert access loads the row again
        ''' or throws, depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadAdvert()
            _Advert = Nothing
        End Sub
    ''' <summary>
    ''' Fills the Advert cache from the context. Without a context it returns quietly when
    ''' __AutoLoad is on and throws when it is off; with an empty key it clears the cache; when the
    ''' cached object already carries the same key it does nothing unless reload is set; otherwise
    ''' it fetches through LoadCached if cached is true and through Load if not.
    ''' </summary>
    Public Sub loadAdvert(Optional reload As Boolean = False,optional cached as Boolean=False)
            ' The inherited field is read into a local once, so the null test and the later Load
            ' or LoadCached call use the same context reference.
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadAdvert")
                End If
            End If

            ' An empty key always leaves the cache empty, so a stale object cannot survive here
            ' after advertno has been cleared.
            If Not _advertno.HasValue Then
                _Advert = Nothing
                Return
            End If

            ' Compares the cached object's own primary key with the current advertno, so a cache
            ' left stale by _FromDictionary or _FromSQLReader, which change the key without
            ' clearing the object, is fetched again. reload=True forces the fetch even when the
            ' keys match.
            If Not _Advert Is Nothing AndAlso Not reload AndAlso CType(_Advert, Quoteadvert).__primarykey = _advertno Then Return

            ' Whatever the context returns replaces the cache; if it returns Nothing, the getter
            ' finds an empty cache again and retries the load on its next access.
            IF cached Then
            _Advert = ddx.LoadCached(Of melredor.Quote.Quoteadvert)(_advertno)
      Else
             _Advert = ddx.Load(Of melredor.Quote.Quoteadvert)(_advertno)
            End If
        End Sub

        ''' <summary>
        ''' Assigns a related object and its key together without going through the advertno setter:
        ''' there is no 0-to-Nothing step, no PropertyModify call and no existence query. The key is
        ''' taken from the object's __primarykey, and PropertyHasChanged("advertno") fires when
        ''' either the object reference or the key changes.
        ''' </summary>
        Public Sub setAdvert(ob As melredor.Quote.Quoteadvert)
            Dim bFound As Boolean
            ' When nothing was cached, bFound starts true, so assigning any object, even one whose
            ' key already equals advertno, reports a change. When an object was cached, only a
            ' different reference counts at this point.
            If isloadedAdvert() Then
                If Not Advert Is ob Then bFound = True
            Else
                bFound = True
            End If
            ' The cache is written before the key so the two never disagree once the method
            ' returns.
            _Advert = ob
            ' Three cases follow: a null object clears the key; an object whose key equals the
            ' current advertno leaves the key as is; any other object writes its key through
            ' Convert.ToInt32, which throws if the key cannot become an integer. Example: advertno
            ' 4 and an object with key 9 sets advertno to 9 and reports the change.
            If ob Is Nothing Then
                _advertno = Nothing
            ElseIf _advertno.HasValue AndAlso _advertno = CType(ob, Quoteadvert).__primarykey Then
            Else
                _advertno = Convert.ToInt32(CType(ob, Quoteadvert).__primarykey)
                bFound = True
            End If
         

            ' Only the key name advertno is reported; the Advert object has no data member of its
            ' own to announce.
            If bFound Then PropertyHasChanged("advertno")
        End Sub
        
    ''' <summary>
    ''' Nullable key for a C_BRANCHES row, following the advertno pattern: 0 clears it, a new value
    ''' is checked against C_BRANCHES when checks apply, and the cached Branch is dropped on change.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property branchno() As System.Nullable(Of Integer )
        Get
            return _branchno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("branchno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _branchno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_branchno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' A branch number with no row throws DatabaseNotFoundException naming
                    ' C_BRANCHES and this table; branchno and Branch stay as they were.
                    If Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Quote]", value))
                End If
                ' Clearing Branch here is what keeps a later Branch read from returning the branch
                ' that belonged to the previous branchno.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert: Nothing for an empty key, a load through loadBranch when
    ''' auto-loading, and an exception otherwise.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Branch() As melredor.Common.C_Branches
        Get
            If Not _branchno.HasValue Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else
                    Throw New System.Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            return _Branch
        End Get
    End Property
    
    ''' <summary>
    ''' Nothing for an empty branchno, otherwise its digits, for example 3 gives "3".
    ''' </summary>
    Public ReadOnly property branchno_NiceID() as String
        Get
            If Not branchno.HasValue Then Return Nothing
            Dim t = branchno
            return t.ToString
        End Get
    End Property

    ''' <summary>
    ''' True whenever a Branch object is held, whether or not its key still equals branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
            If _Branch Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for C_BRANCHES: context check, empty-key clear, matching-key skip
    ''' unless reload, then Load or LoadCached.
    ''' </summary>
    Public Sub loadBranch(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadBranch")
                End If
            End If

            If Not _branchno.HasValue Then
                _Branch = Nothing
                Return
            End If

            ' A cached branch whose primary key equals branchno is kept, so repeated calls cost no
            ' query until reload is passed or the key changes.
            If Not _Branch Is Nothing AndAlso Not reload AndAlso CType(_Branch, melredor.DD.Common.C_Branches).__primarykey = _branchno Then Return

            IF cached Then
            _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
      Else
             _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for C_BRANCHES. Because it bypasses the branchno setter, an object
        ''' whose key is 0 writes 0 into branchno instead of Nothing, and no existence query runs.
        ''' </summary>
        Public Sub setBranch(ob As melredor.Common.C_Branches)
            Dim bFound As Boolean
            If isloadedBranch() Then
                If Not Branch Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Branch = ob
            If ob Is Nothing Then
                _branchno = Nothing
            ElseIf _branchno.HasValue AndAlso _branchno = CType(ob, melredor.DD.Common.C_Branches).__primarykey Then
            Else
                ' Convert.ToInt32 accepts any convertible key type, so a key held as Long 12
                ' becomes 12; a value outside the Integer range throws OverflowException.
                _branchno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Branches).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("branchno")
        End Sub
        
    ''' <summary>
    ''' Nullable key for an EMPLOYEES row. employeeno and edituserno point to the same table, but
    ''' each has its own cached object, so loading one of the three does not fill the others.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property checkbyno() As System.Nullable(Of Integer )
        Get
            return _checkbyno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("checkbyno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _checkbyno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_checkbyno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The existence check for checkbyno queries EMPLOYEES by the new number and
                    ' throws DatabaseNotFoundException when no row matches, leaving checkbyno
                    ' unchanged.
                    If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Checkby = Nothing
                _checkbyno = value
                PropertyHasChanged("checkbyno")
            end if

        End Set
    End Property

    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Checkby() As melredor.Employee.Employees
        Get
            ' Returns Nothing for an empty checkbyno without consulting __AutoLoad, so an unset
            ' reference never throws.
            If Not _checkbyno.HasValue Then Return Nothing
            If _Checkby Is Nothing Then
                If __AutoLoad Then
                    loadCheckby()
                Else
                    Throw New System.Exception("Attempted to access Checkby before calling loadCheckby [EMPLOYEES]")
                End If
            End If
            return _Checkby
        End Get
    End Property
    
    Public ReadOnly property checkbyno_NiceID() as String
        Get
            If Not checkbyno.HasValue Then Return Nothing
            Dim t = checkbyno
            return t.ToString
        End Get
    End Property

    Public Function isloadedCheckby() As Boolean
            If _Checkby Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadCheckby()
            _Checkby = Nothing
        End Sub
    ''' <summary>
    ''' Loads the EMPLOYEES row named by checkbyno; reload forces a fresh fetch and cached routes
    ''' the call through LoadCached.
    ''' </summary>
    Public Sub loadCheckby(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadCheckby")
                End If
            End If

            If Not _checkbyno.HasValue Then
                _Checkby = Nothing
                Return
            End If

            If Not _Checkby Is Nothing AndAlso Not reload AndAlso CType(_Checkby, melredor.DD.Employee.Employees).__primarykey = _checkbyno Then Return

            IF cached Then
            _Checkby = ddx.LoadCached(Of melredor.Employee.Employees)(_checkbyno)
      Else
             _Checkby = ddx.Load(Of melredor.Employee.Employees)(_checkbyno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for the employee in checkbyno; passing Nothing clears both the cached
        ''' employee and the key.
        ''' </summary>
        Public Sub setCheckby(ob As melredor.Employee.Employees)
            Dim bFound As Boolean
            If isloadedCheckby() Then
                If Not Checkby Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Checkby = ob
            If ob Is Nothing Then
                _checkbyno = Nothing
            ElseIf _checkbyno.HasValue AndAlso _checkbyno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
            Else
                _checkbyno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("checkbyno")
        End Sub
        
    ''' <summary>
    ''' Boolean setter pattern also used by is_won, is_proforma, is_order, is_template,
    ''' use_freehand_detail, is_estimate and the three allow_ flags: PropertyModify's result is
    ''' converted with CBool and stored only when it differs from the field.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property completed() As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            ' CBool accepts numbers as well as Boolean values, so a PropertyModify result of 1
            ' stores True and 0 stores False; a value it cannot convert throws before the field
            ' changes.
            value=CBool(PropertyModify("completed",value))
            If _completed <> value Then
                bfound = True
            End If
            if bfound = True then
                _completed = value
                PropertyHasChanged("completed")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String column limited to 80 characters, cut before PropertyModify runs.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property contact() As String
        Get
            Return _contact
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            ' Example: a 95-character name keeps its first 80 characters, and the change is
            ' reported even if those 80 equal the stored text.
            if value isnot nothing AndAlso value.length>80 then
                value = value.substring(0,80)
                bfound=true
            End IF
            value=CStr(PropertyModify("contact",value))
            If value Is nothing then
                If _contact IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_contact) Then
                bfound = True
            End if
            if bfound = True then
                _contact = value
                PropertyHasChanged("contact")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a DBMASTER row, exposed as the related object Cust; 0 clears it like
    ''' Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property custno() As System.Nullable(Of Integer )
        Get
            return _custno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("custno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _custno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_custno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The customer number is checked against DBMASTER only when a context is
                    ' attached, it is not loading, and __checkForeignExists is on; otherwise any
                    ' number is accepted.
                    If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Cust = Nothing
                _custno = value
                PropertyHasChanged("custno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the DBMASTER row named by custno.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Cust() As melredor.Customer.Dbmaster
        Get
            If Not _custno.HasValue Then Return Nothing
            If _Cust Is Nothing Then
                If __AutoLoad Then
                    loadCust()
                Else
                    Throw New System.Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            return _Cust
        End Get
    End Property
    
    Public ReadOnly property custno_NiceID() as String
        Get
            If Not custno.HasValue Then Return Nothing
            Dim t = custno
            return t.ToString
        End Get
    End Property

    Public Function isloadedCust() As Boolean
            If _Cust Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadCust()
            _Cust = Nothing
        End Sub
    ''' <summary>
    ''' Loads the DBMASTER row named by custno; an empty custno leaves Cust empty and makes no call.
    ''' </summary>
    Public Sub loadCust(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadCust")
                End If
            End If

            If Not _custno.HasValue Then
                _Cust = Nothing
                Return
            End If

            If Not _Cust Is Nothing AndAlso Not reload AndAlso CType(_Cust, melredor.DD.Customer.Dbmaster).__primarykey = _custno Then Return

            IF cached Then
            _Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
      Else
             _Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for DBMASTER; the key comes from the customer object and is not
        ''' checked against the database.
        ''' </summary>
        Public Sub setCust(ob As melredor.Customer.Dbmaster)
            Dim bFound As Boolean
            If isloadedCust() Then
                If Not Cust Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Cust = ob
            If ob Is Nothing Then
                _custno = Nothing
            ElseIf _custno.HasValue AndAlso _custno = CType(ob, melredor.DD.Customer.Dbmaster).__primarykey Then
            Else
                _custno = Convert.ToInt32(CType(ob, melredor.DD.Customer.Dbmaster).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("custno")
        End Sub
        
    ''' <summary>
    ''' Nullable date setter pattern used by the five date fields and timepromised: no trimming or
    ''' range check, PropertyModify may replace the value, and a change is reported only when the
    ''' stored value differs.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property dateclose_estimated() As System.Nullable(Of DateTime )
        Get
            return _dateclose_estimated
        End Get
        Set(ByVal Value As System.Nullable(Of DateTime))
            Dim bfound as boolean=false
            value=CType(PropertyModify("dateclose_estimated",value),System.Nullable(Of DateTime))
            If value Is nothing Then
                If _dateclose_estimated IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_dateclose_estimated) Then
                bfound = True
            End If
            if bfound = True then
                _dateclose_estimated = value
                PropertyHasChanged("dateclose_estimated")
            end if

        End Set
    End Property
    ''' <summary>
    ''' Same date pattern; nothing in this class sets datecompleted when completed changes, so the
    ''' two are kept in step only by callers.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property datecompleted() As System.Nullable(Of DateTime )
        Get
            return _datecompleted
        End Get
        Set(ByVal Value As System.Nullable(Of DateTime))
            Dim bfound as boolean=false
            value=CType(PropertyModify("datecompleted",value),System.Nullable(Of DateTime))
            If value Is nothing Then
                If _datecompleted IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_datecompleted) Then
                bfound = True
            End If
            if bfound = True then
                _datecompleted = value
                PropertyHasChanged("datecompleted")
            end if

        End Set
    End Property
    ''' <summary>
    ''' Same date pattern for datefollowup; Nothing and a date compare as different, so clearing a
    ''' set date is reported.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property datefollowup() As System.Nullable(Of DateTime )
        Get
            return _datefollowup
        End Get
        Set(ByVal Value As System.Nullable(Of DateTime))
            Dim bfound as boolean=false
            value=CType(PropertyModify("datefollowup",value),System.Nullable(Of DateTime))
            If value Is nothing Then
                If _datefollowup IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_datefollowup) Then
                bfound = True
            End If
            if bfound = True then
                _datefollowup = value
                PropertyHasChanged("datefollowup")
            end if

        End Set
    End Property
    ''' <summary>
    ''' Same date pattern for datequote.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property datequote() As System.Nullable(Of DateTime )
        Get
            return _datequote
        End Get
        Set(ByVal Value As System.Nullable(Of DateTime))
            Dim bfound as boolean=false
            value=CType(PropertyModify("datequote",value),System.Nullable(Of DateTime))
            If value Is nothing Then
                If _datequote IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_datequote) Then
                bfound = True
            End If
            if bfound = True then
                _datequote = value
                PropertyHasChanged("datequote")
            end if

        End Set
    End Property
    ''' <summary>
    ''' Same date pattern for editdate; this class does not write it when other fields change, so it
    ''' holds whatever a caller or a load put there.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property editdate() As System.Nullable(Of DateTime )
        Get
            return _editdate
        End Get
        Set(ByVal Value As System.Nullable(Of DateTime))
            Dim bfound as boolean=false
            value=CType(PropertyModify("editdate",value),System.Nullable(Of DateTime))
            If value Is nothing Then
                If _editdate IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_editdate) Then
                bfound = True
            End If
            if bfound = True then
                _editdate = value
                PropertyHasChanged("editdate")
            end if

        End Set
    End Property
    ''' <summary>
    ''' Nullable EMPLOYEES key, separate from checkbyno and edituserno, with its own cached
    ''' Employee.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property employeeno() As System.Nullable(Of Integer )
        Get
            return _employeeno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("employeeno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _employeeno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_employeeno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' A missing EMPLOYEES row throws before the key changes, so employeeno and
                    ' Employee stay as they were.
                    If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Employee = Nothing
                _employeeno = value
                PropertyHasChanged("employeeno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the EMPLOYEES row named by employeeno.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Employee() As melredor.Employee.Employees
        Get
            If Not _employeeno.HasValue Then Return Nothing
            If _Employee Is Nothing Then
                If __AutoLoad Then
                    loadEmployee()
                Else
                    Throw New System.Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            return _Employee
        End Get
    End Property
    
    Public ReadOnly property employeeno_NiceID() as String
        Get
            If Not employeeno.HasValue Then Return Nothing
            Dim t = employeeno
            return t.ToString
        End Get
    End Property

    Public Function isloadedEmployee() As Boolean
            If _Employee Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadEmployee()
            _Employee = Nothing
        End Sub
    ''' <summary>
    ''' Loads the employee named by employeeno through Load or LoadCached, skipping the call when
    ''' the cached employee already has that key.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadEmployee")
                End If
            End If

            If Not _employeeno.HasValue Then
                _Employee = Nothing
                Return
            End If

            If Not _Employee Is Nothing AndAlso Not reload AndAlso CType(_Employee, melredor.DD.Employee.Employees).__primarykey = _employeeno Then Return

            IF cached Then
            _Employee = ddx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
      Else
             _Employee = ddx.Load(Of melredor.Employee.Employees)(_employeeno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for the employee in employeeno.
        ''' </summary>
        Public Sub setEmployee(ob As melredor.Employee.Employees)
            Dim bFound As Boolean
            If isloadedEmployee() Then
                If Not Employee Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Employee = ob
            If ob Is Nothing Then
                _employeeno = Nothing
            ElseIf _employeeno.HasValue AndAlso _employeeno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
            Else
                _employeeno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("employeeno")
        End Sub
        
    ''' <summary>
    ''' Nullable key for a QUOTEREQUESTED row. Its dictionary and reader key is howrequested, not
    ''' howrequestedno, so data arriving under the property name is not picked up by
    ''' _FromDictionary.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property howrequestedno() As System.Nullable(Of Integer )
        Get
            return _howrequestedno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("howrequestedno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _howrequestedno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_howrequestedno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to QUOTEREQUESTED and the exception text names that table
                    ' and this one.
                    If Not _ddx.Exists(Of melredor.Quote.Quoterequested)(value) Then Throw New DatabaseNotFoundException(String.Format("QUOTEREQUESTED #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Howrequested = Nothing
                _howrequestedno = value
                PropertyHasChanged("howrequestedno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the QUOTEREQUESTED row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly  Property Howrequested() As melredor.Quote.Quoterequested
        Get
            If Not _howrequestedno.HasValue Then Return Nothing
            If _Howrequested Is Nothing Then
                If __AutoLoad Then
                    loadHowrequested()
                Else
                    Throw New System.Exception("Attempted to access Howrequested before calling loadHowrequested [QUOTEREQUESTED]")
                End If
            End If
            return _Howrequested
        End Get
    End Property
    
    Public ReadOnly property howrequestedno_NiceID() as String
        Get
            If Not howrequestedno.HasValue Then Return Nothing
            Dim t = howrequestedno
            return t.ToString
        End Get
    End Property

    Public Function isloadedHowrequested() As Boolean
            If _Howrequested Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadHowrequested()
            _Howrequested = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for QUOTEREQUESTED.
    ''' </summary>
    Public Sub loadHowrequested(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadHowrequested")
                End If
            End If

            If Not _howrequestedno.HasValue Then
                _Howrequested = Nothing
                Return
            End If

            If Not _Howrequested Is Nothing AndAlso Not reload AndAlso CType(_Howrequested, Quoterequested).__primarykey = _howrequestedno Then Return

            IF cached Then
            _Howrequested = ddx.LoadCached(Of melredor.Quote.Quoterequested)(_howrequestedno)
      Else
             _Howrequested = ddx.Load(Of melredor.Quote.Quoterequested)(_howrequestedno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for QUOTEREQUESTED; it reports under howrequestedno, the property
        ''' name, while the stored dictionary key stays howrequested.
        ''' </summary>
        Public Sub setHowrequested(ob As melredor.Quote.Quoterequested)
            Dim bFound As Boolean
            If isloadedHowrequested() Then
                If Not Howrequested Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Howrequested = ob
            If ob Is Nothing Then
                _howrequestedno = Nothing
            ElseIf _howrequestedno.HasValue AndAlso _howrequestedno = CType(ob, Quoterequested).__primarykey Then
            Else
                _howrequestedno = Convert.ToInt32(CType(ob, Quoterequested).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("howrequestedno")
        End Sub
        
    ''' <summary>
    ''' Nullable key for a QUOTEHOWWON row; like howrequestedno, its dictionary and reader key drops
    ''' the no suffix and is howwon.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property howwonno() As System.Nullable(Of Integer )
        Get
            return _howwonno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("howwonno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _howwonno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_howwonno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to QUOTEHOWWON; a missing row throws and leaves howwonno
                    ' unchanged.
                    If Not _ddx.Exists(Of melredor.Quote.Quotehowwon)(value) Then Throw New DatabaseNotFoundException(String.Format("QUOTEHOWWON #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Howwon = Nothing
                _howwonno = value
                PropertyHasChanged("howwonno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the QUOTEHOWWON row.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Howwon() As melredor.Quote.Quotehowwon
        Get
            If Not _howwonno.HasValue Then Return Nothing
            If _Howwon Is Nothing Then
                If __AutoLoad Then
                    loadHowwon()
                Else
                    Throw New System.Exception("Attempted to access Howwon before calling loadHowwon [QUOTEHOWWON]")
                End If
            End If
            return _Howwon
        End Get
    End Property
    
    Public ReadOnly property howwonno_NiceID() as String
        Get
            If Not howwonno.HasValue Then Return Nothing
            Dim t = howwonno
            return t.ToString
        End Get
    End Property

    Public Function isloadedHowwon() As Boolean
            If _Howwon Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadHowwon()
            _Howwon = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for QUOTEHOWWON.
    ''' </summary>
    Public Sub loadHowwon(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadHowwon")
                End If
            End If

            If Not _howwonno.HasValue Then
                _Howwon = Nothing
                Return
            End If

            If Not _Howwon Is Nothing AndAlso Not reload AndAlso CType(_Howwon, Quotehowwon).__primarykey = _howwonno Then Return

            IF cached Then
            _Howwon = ddx.LoadCached(Of melredor.Quote.Quotehowwon)(_howwonno)
      Else
             _Howwon = ddx.Load(Of melredor.Quote.Quotehowwon)(_howwonno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for QUOTEHOWWON; nothing here links it to is_won, so the two flags
        ''' stay independent.
        ''' </summary>
        Public Sub setHowwon(ob As melredor.Quote.Quotehowwon)
            Dim bFound As Boolean
            If isloadedHowwon() Then
                If Not Howwon Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Howwon = ob
            If ob Is Nothing Then
                _howwonno = Nothing
            ElseIf _howwonno.HasValue AndAlso _howwonno = CType(ob, Quotehowwon).__primarykey Then
            Else
                _howwonno = Convert.ToInt32(CType(ob, Quotehowwon).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("howwonno")
        End Sub
        
    ''' <summary>
    ''' Nullable key for an INV_INVOICE row, following the advertno pattern.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property invoiceno() As System.Nullable(Of Integer )
        Get
            return _invoiceno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("invoiceno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _invoiceno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_invoiceno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to INV_INVOICE; a missing invoice number throws
                    ' DatabaseNotFoundException and leaves invoiceno as it was.
                    If Not _ddx.Exists(Of melredor.Invoice.Inv_Invoice)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Invoice = Nothing
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the invoice named by invoiceno.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly  Property Invoice() As melredor.Invoice.Inv_Invoice
        Get
            If Not _invoiceno.HasValue Then Return Nothing
            If _Invoice Is Nothing Then
                If __AutoLoad Then
                    loadInvoice()
                Else
                    Throw New System.Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                End If
            End If
            return _Invoice
        End Get
    End Property
    
    Public ReadOnly property invoiceno_NiceID() as String
        Get
            If Not invoiceno.HasValue Then Return Nothing
            Dim t = invoiceno
            return t.ToString
        End Get
    End Property

    Public Function isloadedInvoice() As Boolean
            If _Invoice Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadInvoice()
            _Invoice = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for INV_INVOICE.
    ''' </summary>
    Public Sub loadInvoice(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadInvoice")
                End If
            End If

            If Not _invoiceno.HasValue Then
                _Invoice = Nothing
                Return
            End If

            If Not _Invoice Is Nothing AndAlso Not reload AndAlso CType(_Invoice, melredor.DD.Invoice.Inv_Invoice).__primarykey = _invoiceno Then Return

            IF cached Then
            _Invoice = ddx.LoadCached(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
      Else
             _Invoice = ddx.Load(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for INV_INVOICE.
        ''' </summary>
        Public Sub setInvoice(ob As melredor.Invoice.Inv_Invoice)
            Dim bFound As Boolean
            If isloadedInvoice() Then
                If Not Invoice Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Invoice = ob
            If ob Is Nothing Then
                _invoiceno = Nothing
            ElseIf _invoiceno.HasValue AndAlso _invoiceno = CType(ob, melredor.DD.Invoice.Inv_Invoice).__primarykey Then
            Else
                _invoiceno = Convert.ToInt32(CType(ob, melredor.DD.Invoice.Inv_Invoice).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("invoiceno")
        End Sub
        
    ''' <summary>
    ''' Nullable key for a JOBCARD row, following the advertno pattern.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property jobno() As System.Nullable(Of Integer )
        Get
            return _jobno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("jobno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _jobno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_jobno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to JOBCARD; a missing job number throws and leaves jobno
                    ' unchanged.
                    If Not _ddx.Exists(Of melredor.Jobcard_.Jobcard)(value) Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Job = Nothing
                _jobno = value
                PropertyHasChanged("jobno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the JOBCARD row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly  Property Job() As melredor.Jobcard_.Jobcard
        Get
            If Not _jobno.HasValue Then Return Nothing
            If _Job Is Nothing Then
                If __AutoLoad Then
                    loadJob()
                Else
                    Throw New System.Exception("Attempted to access Job before calling loadJob [JOBCARD]")
                End If
            End If
            return _Job
        End Get
    End Property
    
    Public ReadOnly property jobno_NiceID() as String
        Get
            If Not jobno.HasValue Then Return Nothing
            Dim t = jobno
            return t.ToString
        End Get
    End Property

    Public Function isloadedJob() As Boolean
            If _Job Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadJob()
            _Job = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for JOBCARD.
    ''' </summary>
    Public Sub loadJob(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadJob")
                End If
            End If

            If Not _jobno.HasValue Then
                _Job = Nothing
                Return
            End If

            If Not _Job Is Nothing AndAlso Not reload AndAlso CType(_Job, melredor.DD.Jobcard_.Jobcard).__primarykey = _jobno Then Return

            IF cached Then
            _Job = ddx.LoadCached(Of melredor.Jobcard_.Jobcard)(_jobno)
      Else
             _Job = ddx.Load(Of melredor.Jobcard_.Jobcard)(_jobno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for JOBCARD.
        ''' </summary>
        Public Sub setJob(ob As melredor.Jobcard_.Jobcard)
            Dim bFound As Boolean
            If isloadedJob() Then
                If Not Job Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Job = ob
            If ob Is Nothing Then
                _jobno = Nothing
            ElseIf _jobno.HasValue AndAlso _jobno = CType(ob, melredor.DD.Jobcard_.Jobcard).__primarykey Then
            Else
                _jobno = Convert.ToInt32(CType(ob, melredor.DD.Jobcard_.Jobcard).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("jobno")
        End Sub
        
    ''' <summary>
    ''' String column limited to 100 characters; the text is stored as given and is not derived from
    ''' any other field here.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property namefetch() As String
        Get
            Return _namefetch
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            if value isnot nothing AndAlso value.length>100 then
                value = value.substring(0,100)
                bfound=true
            End IF
            value=CStr(PropertyModify("namefetch",value))
            If value Is nothing then
                If _namefetch IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_namefetch) Then
                bfound = True
            End if
            if bfound = True then
                _namefetch = value
                PropertyHasChanged("namefetch")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String column limited to 255 characters, cut before PropertyModify.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            if value isnot nothing AndAlso value.length>255 then
                value = value.substring(0,255)
                bfound=true
            End IF
            value=CStr(PropertyModify("nota",value))
            If value Is nothing then
                If _nota IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_nota) Then
                bfound = True
            End if
            if bfound = True then
                _nota = value
                PropertyHasChanged("nota")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String column limited to 4000 characters, the largest limit applied in this class; a
    ''' 5000-character note keeps its first 4000.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property nota2() As String
        Get
            Return _nota2
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            if value isnot nothing AndAlso value.length>4000 then
                value = value.substring(0,4000)
                bfound=true
            End IF
            value=CStr(PropertyModify("nota2",value))
            If value Is nothing then
                If _nota2 IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_nota2) Then
                bfound = True
            End if
            if bfound = True then
                _nota2 = value
                PropertyHasChanged("nota2")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String column limited to 50 characters, cut before PropertyModify.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property orderno() As String
        Get
            Return _orderno
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            if value isnot nothing AndAlso value.length>50 then
                value = value.substring(0,50)
                bfound=true
            End IF
            value=CStr(PropertyModify("orderno",value))
            If value Is nothing then
                If _orderno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_orderno) Then
                bfound = True
            End if
            if bfound = True then
                _orderno = value
                PropertyHasChanged("orderno")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Decimal setter pattern used by every decimal here: values outside the bounds Main gives for
    ''' the column's precision and scale are clamped, PropertyModify may replace the result, and the
    ''' value is stored only when it differs.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property probability() As Decimal 
        Get
            Return _probability
        End Get
        Set(ByVal Value As Decimal )
            Dim bfound as boolean=false
            ' Clamping is skipped while the attached context is loading, so values set during a
            ' load are kept even when out of range; with no context attached the value is clamped.
            ' An assignment above the bound becomes exactly what MaxValuePrecisionScale(5,2)
            ' returns.
            If value >Main.MaxValuePrecisionScale(5,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(5,2) 
            End If
            If value < Main.MinValuePrecisionScale(5,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(5,2) 
            End If
            ' The bounds are applied before PropertyModify, so a value that PropertyModify returns
            ' is stored without being clamped again.
            value=CDec(PropertyModify("probability",value))
            If _probability <> value Then
                bfound = True
            End If
            if bfound = True then
                _probability = value
                PropertyHasChanged("probability")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same decimal pattern with precision 12 and scale 2.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property quoteamt() As Decimal 
        Get
            Return _quoteamt
        End Get
        Set(ByVal Value As Decimal )
            Dim bfound as boolean=false
            If value >Main.MaxValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2) 
            End If
            If value < Main.MinValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2) 
            End If
            value=CDec(PropertyModify("quoteamt",value))
            If _quoteamt <> value Then
                bfound = True
            End If
            if bfound = True then
                _quoteamt = value
                PropertyHasChanged("quoteamt")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Plain integer, unlike the nullable keys: no 0-to-Nothing step, no existence check and no
    ''' related object, so 0 is stored as 0.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property quotecardtypeno() As Integer 
        Get
            Return _quotecardtypeno
        End Get
        Set(ByVal Value As Integer )
            Dim bfound as boolean=false
            value=CInt(PropertyModify("quotecardtypeno",value))
            If _quotecardtypeno <> value Then
                bfound = True
            End If
            if bfound = True then
                _quotecardtypeno = value
                PropertyHasChanged("quotecardtypeno")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a QUOTESTATUS row, following the advertno pattern.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property statusno() As System.Nullable(Of Integer )
        Get
            return _statusno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("statusno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _statusno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_statusno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to QUOTESTATUS; a missing status throws and leaves statusno
                    ' unchanged.
                    If Not _ddx.Exists(Of melredor.Quote.Quotestatus)(value) Then Throw New DatabaseNotFoundException(String.Format("QUOTESTATUS #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Status = Nothing
                _statusno = value
                PropertyHasChanged("statusno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the QUOTESTATUS row.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly  Property Status() As melredor.Quote.Quotestatus
        Get
            If Not _statusno.HasValue Then Return Nothing
            If _Status Is Nothing Then
                If __AutoLoad Then
                    loadStatus()
                Else
                    Throw New System.Exception("Attempted to access Status before calling loadStatus [QUOTESTATUS]")
                End If
            End If
            return _Status
        End Get
    End Property
    
    Public ReadOnly property statusno_NiceID() as String
        Get
            If Not statusno.HasValue Then Return Nothing
            Dim t = statusno
            return t.ToString
        End Get
    End Property

    Public Function isloadedStatus() As Boolean
            If _Status Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadStatus()
            _Status = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for QUOTESTATUS.
    ''' </summary>
    Public Sub loadStatus(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadStatus")
                End If
            End If

            If Not _statusno.HasValue Then
                _Status = Nothing
                Return
            End If

            If Not _Status Is Nothing AndAlso Not reload AndAlso CType(_Status, Quotestatus).__primarykey = _statusno Then Return

            IF cached Then
            _Status = ddx.LoadCached(Of melredor.Quote.Quotestatus)(_statusno)
      Else
             _Status = ddx.Load(Of melredor.Quote.Quotestatus)(_statusno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for QUOTESTATUS; completed and is_won are not touched when the status
        ''' changes.
        ''' </summary>
        Public Sub setStatus(ob As melredor.Quote.Quotestatus)
            Dim bFound As Boolean
            If isloadedStatus() Then
                If Not Status Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Status = ob
            If ob Is Nothing Then
                _statusno = Nothing
            ElseIf _statusno.HasValue AndAlso _statusno = CType(ob, Quotestatus).__primarykey Then
            Else
                _statusno = Convert.ToInt32(CType(ob, Quotestatus).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("statusno")
        End Sub
        
    ''' <summary>
    ''' Same nullable date pattern as the other dates.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property timepromised() As System.Nullable(Of DateTime )
        Get
            return _timepromised
        End Get
        Set(ByVal Value As System.Nullable(Of DateTime))
            Dim bfound as boolean=false
            value=CType(PropertyModify("timepromised",value),System.Nullable(Of DateTime))
            If value Is nothing Then
                If _timepromised IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_timepromised) Then
                bfound = True
            End If
            if bfound = True then
                _timepromised = value
                PropertyHasChanged("timepromised")
            end if

        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a QUOTETYPE row, exposed as the related object Type.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property typeno() As System.Nullable(Of Integer )
        Get
            return _typeno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("typeno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _typeno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_typeno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to QUOTETYPE; a missing type throws and leaves typeno
                    ' unchanged.
                    If Not _ddx.Exists(Of melredor.Quote.Quotetype)(value) Then Throw New DatabaseNotFoundException(String.Format("QUOTETYPE #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Type = Nothing
                _typeno = value
                PropertyHasChanged("typeno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the QUOTETYPE row.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Type() As melredor.Quote.Quotetype
        Get
            If Not _typeno.HasValue Then Return Nothing
            If _Type Is Nothing Then
                If __AutoLoad Then
                    loadType()
                Else
                    Throw New System.Exception("Attempted to access Type before calling loadType [QUOTETYPE]")
                End If
            End If
            return _Type
        End Get
    End Property
    
    Public ReadOnly property typeno_NiceID() as String
        Get
            If Not typeno.HasValue Then Return Nothing
            Dim t = typeno
            return t.ToString
        End Get
    End Property

    Public Function isloadedType() As Boolean
            If _Type Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadType()
            _Type = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for QUOTETYPE.
    ''' </summary>
    Public Sub loadType(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadType")
                End If
            End If

            If Not _typeno.HasValue Then
                _Type = Nothing
                Return
            End If

            If Not _Type Is Nothing AndAlso Not reload AndAlso CType(_Type, Quotetype).__primarykey = _typeno Then Return

            IF cached Then
            _Type = ddx.LoadCached(Of melredor.Quote.Quotetype)(_typeno)
      Else
             _Type = ddx.Load(Of melredor.Quote.Quotetype)(_typeno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for QUOTETYPE.
        ''' </summary>
        Public Sub setType(ob As melredor.Quote.Quotetype)
            Dim bFound As Boolean
            If isloadedType() Then
                If Not Type Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Type = ob
            If ob Is Nothing Then
                _typeno = Nothing
            ElseIf _typeno.HasValue AndAlso _typeno = CType(ob, Quotetype).__primarykey Then
            Else
                _typeno = Convert.ToInt32(CType(ob, Quotetype).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("typeno")
        End Sub
        
    ''' <summary>
    ''' Nullable EMPLOYEES key whose dictionary and reader key is edituser, without the no suffix.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property edituserno() As System.Nullable(Of Integer )
        Get
            return _edituserno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("edituserno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _edituserno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_edituserno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to EMPLOYEES, as for checkbyno and employeeno.
                    If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Edituser = Nothing
                _edituserno = value
                PropertyHasChanged("edituserno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the employee named by edituserno.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Edituser() As melredor.Employee.Employees
        Get
            If Not _edituserno.HasValue Then Return Nothing
            If _Edituser Is Nothing Then
                If __AutoLoad Then
                    loadEdituser()
                Else
                    Throw New System.Exception("Attempted to access Edituser before calling loadEdituser [EMPLOYEES]")
                End If
            End If
            return _Edituser
        End Get
    End Property
    
    Public ReadOnly property edituserno_NiceID() as String
        Get
            If Not edituserno.HasValue Then Return Nothing
            Dim t = edituserno
            return t.ToString
        End Get
    End Property

    Public Function isloadedEdituser() As Boolean
            If _Edituser Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadEdituser()
            _Edituser = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for the edituserno employee.
    ''' </summary>
    Public Sub loadEdituser(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadEdituser")
                End If
            End If

            If Not _edituserno.HasValue Then
                _Edituser = Nothing
                Return
            End If

            If Not _Edituser Is Nothing AndAlso Not reload AndAlso CType(_Edituser, melredor.DD.Employee.Employees).__primarykey = _edituserno Then Return

            IF cached Then
            _Edituser = ddx.LoadCached(Of melredor.Employee.Employees)(_edituserno)
      Else
             _Edituser = ddx.Load(Of melredor.Employee.Employees)(_edituserno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for edituserno; the change is reported under edituserno even though
        ''' the dictionary key is edituser.
        ''' </summary>
        Public Sub setEdituser(ob As melredor.Employee.Employees)
            Dim bFound As Boolean
            If isloadedEdituser() Then
                If Not Edituser Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Edituser = ob
            If ob Is Nothing Then
                _edituserno = Nothing
            ElseIf _edituserno.HasValue AndAlso _edituserno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
            Else
                _edituserno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("edituserno")
        End Sub
        
    ''' <summary>
    ''' Same Boolean pattern; is_won is stored independently of howwonno and statusno.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property is_won() As Boolean
        Get
            Return _is_won
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("is_won",value))
            If _is_won <> value Then
                bfound = True
            End If
            if bfound = True then
                _is_won = value
                PropertyHasChanged("is_won")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean pattern for is_proforma.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property is_proforma() As Boolean
        Get
            Return _is_proforma
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("is_proforma",value))
            If _is_proforma <> value Then
                bfound = True
            End If
            if bfound = True then
                _is_proforma = value
                PropertyHasChanged("is_proforma")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean pattern for is_order.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property is_order() As Boolean
        Get
            Return _is_order
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("is_order",value))
            If _is_order <> value Then
                bfound = True
            End If
            if bfound = True then
                _is_order = value
                PropertyHasChanged("is_order")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same decimal pattern with precision 12 and scale 2. Each total is clamped on its own;
    ''' nothing here checks that total_inc equals total_exc plus total_tax.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property total_inc() As Decimal 
        Get
            Return _total_inc
        End Get
        Set(ByVal Value As Decimal )
            Dim bfound as boolean=false
            If value >Main.MaxValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2) 
            End If
            If value < Main.MinValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2) 
            End If
            value=CDec(PropertyModify("total_inc",value))
            If _total_inc <> value Then
                bfound = True
            End If
            if bfound = True then
                _total_inc = value
                PropertyHasChanged("total_inc")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same decimal pattern with precision 12 and scale 2.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property total_exc() As Decimal 
        Get
            Return _total_exc
        End Get
        Set(ByVal Value As Decimal )
            Dim bfound as boolean=false
            If value >Main.MaxValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2) 
            End If
            If value < Main.MinValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2) 
            End If
            value=CDec(PropertyModify("total_exc",value))
            If _total_exc <> value Then
                bfound = True
            End If
            if bfound = True then
                _total_exc = value
                PropertyHasChanged("total_exc")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same decimal pattern with precision 12 and scale 2.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property total_tax() As Decimal 
        Get
            Return _total_tax
        End Get
        Set(ByVal Value As Decimal )
            Dim bfound as boolean=false
            If value >Main.MaxValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2) 
            End If
            If value < Main.MinValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2) 
            End If
            value=CDec(PropertyModify("total_tax",value))
            If _total_tax <> value Then
                bfound = True
            End If
            if bfound = True then
                _total_tax = value
                PropertyHasChanged("total_tax")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String without a length limit, unlike contact, so text of any length reaches PropertyModify
    ''' and is stored.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property contact_number() As String
        Get
            Return _contact_number
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            value=CStr(PropertyModify("contact_number",value))
            If value Is nothing then
                If _contact_number IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_contact_number) Then
                bfound = True
            End if
            if bfound = True then
                _contact_number = value
                PropertyHasChanged("contact_number")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String without a length limit; the value is not checked for any address format.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property contact_email() As String
        Get
            Return _contact_email
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            value=CStr(PropertyModify("contact_email",value))
            If value Is nothing then
                If _contact_email IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_contact_email) Then
                bfound = True
            End if
            if bfound = True then
                _contact_email = value
                PropertyHasChanged("contact_email")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String without a length limit; it holds free text and is not linked to
    ''' customer_billing_addressno.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property customer_address() As String
        Get
            Return _customer_address
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            value=CStr(PropertyModify("customer_address",value))
            If value Is nothing then
                If _customer_address IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_customer_address) Then
                bfound = True
            End if
            if bfound = True then
                _customer_address = value
                PropertyHasChanged("customer_address")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Free-text delivery address with no length limit, separate from customer_delivery_addressno,
    ''' which references a DBMASTERADDRESS row.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property customer_delivery_address() As String
        Get
            Return _customer_delivery_address
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            value=CStr(PropertyModify("customer_delivery_address",value))
            If value Is nothing then
                If _customer_delivery_address IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_customer_delivery_address) Then
                bfound = True
            End if
            if bfound = True then
                _customer_delivery_address = value
                PropertyHasChanged("customer_delivery_address")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean pattern for is_template.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property is_template() As Boolean
        Get
            Return _is_template
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("is_template",value))
            If _is_template <> value Then
                bfound = True
            End If
            if bfound = True then
                _is_template = value
                PropertyHasChanged("is_template")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String column limited to 255 characters, cut before PropertyModify.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property custom_str_1() As String
        Get
            Return _custom_str_1
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            if value isnot nothing AndAlso value.length>255 then
                value = value.substring(0,255)
                bfound=true
            End IF
            value=CStr(PropertyModify("custom_str_1",value))
            If value Is nothing then
                If _custom_str_1 IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_custom_str_1) Then
                bfound = True
            End if
            if bfound = True then
                _custom_str_1 = value
                PropertyHasChanged("custom_str_1")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String column limited to 255 characters, cut before PropertyModify.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property custom_str_2() As String
        Get
            Return _custom_str_2
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            if value isnot nothing AndAlso value.length>255 then
                value = value.substring(0,255)
                bfound=true
            End IF
            value=CStr(PropertyModify("custom_str_2",value))
            If value Is nothing then
                If _custom_str_2 IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_custom_str_2) Then
                bfound = True
            End if
            if bfound = True then
                _custom_str_2 = value
                PropertyHasChanged("custom_str_2")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same integer pattern as quoteno; 0 is a stored value, not a cleared one.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property custom_int_1() As Integer 
        Get
            Return _custom_int_1
        End Get
        Set(ByVal Value As Integer )
            Dim bfound as boolean=false
            value=CInt(PropertyModify("custom_int_1",value))
            If _custom_int_1 <> value Then
                bfound = True
            End If
            if bfound = True then
                _custom_int_1 = value
                PropertyHasChanged("custom_int_1")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same integer pattern as quoteno.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property custom_int_2() As Integer 
        Get
            Return _custom_int_2
        End Get
        Set(ByVal Value As Integer )
            Dim bfound as boolean=false
            value=CInt(PropertyModify("custom_int_2",value))
            If _custom_int_2 <> value Then
                bfound = True
            End If
            if bfound = True then
                _custom_int_2 = value
                PropertyHasChanged("custom_int_2")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a C_TAX_SYSTEM row, following the advertno pattern.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property taxsystemno() As System.Nullable(Of Integer )
        Get
            return _taxsystemno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("taxsystemno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _taxsystemno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_taxsystemno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to C_TAX_SYSTEM; nothing in this class recalculates the
                    ' totals when the tax system changes.
                    If Not _ddx.Exists(Of melredor.Common.C_Tax_System)(value) Then Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Taxsystem = Nothing
                _taxsystemno = value
                PropertyHasChanged("taxsystemno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the C_TAX_SYSTEM row.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly  Property Taxsystem() As melredor.Common.C_Tax_System
        Get
            If Not _taxsystemno.HasValue Then Return Nothing
            If _Taxsystem Is Nothing Then
                If __AutoLoad Then
                    loadTaxsystem()
                Else
                    Throw New System.Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
                End If
            End If
            return _Taxsystem
        End Get
    End Property
    
    Public ReadOnly property taxsystemno_NiceID() as String
        Get
            If Not taxsystemno.HasValue Then Return Nothing
            Dim t = taxsystemno
            return t.ToString
        End Get
    End Property

    Public Function isloadedTaxsystem() As Boolean
            If _Taxsystem Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadTaxsystem()
            _Taxsystem = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for C_TAX_SYSTEM.
    ''' </summary>
    Public Sub loadTaxsystem(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadTaxsystem")
                End If
            End If

            If Not _taxsystemno.HasValue Then
                _Taxsystem = Nothing
                Return
            End If

            If Not _Taxsystem Is Nothing AndAlso Not reload AndAlso CType(_Taxsystem, melredor.DD.Common.C_Tax_System).__primarykey = _taxsystemno Then Return

            IF cached Then
            _Taxsystem = ddx.LoadCached(Of melredor.Common.C_Tax_System)(_taxsystemno)
      Else
             _Taxsystem = ddx.Load(Of melredor.Common.C_Tax_System)(_taxsystemno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for C_TAX_SYSTEM.
        ''' </summary>
        Public Sub setTaxsystem(ob As melredor.Common.C_Tax_System)
            Dim bFound As Boolean
            If isloadedTaxsystem() Then
                If Not Taxsystem Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Taxsystem = ob
            If ob Is Nothing Then
                _taxsystemno = Nothing
            ElseIf _taxsystemno.HasValue AndAlso _taxsystemno = CType(ob, melredor.DD.Common.C_Tax_System).__primarykey Then
            Else
                _taxsystemno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Tax_System).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("taxsystemno")
        End Sub
        
    ''' <summary>
    ''' Same Boolean pattern; freehand_detail_description is stored whether this flag is on or off.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property use_freehand_detail() As Boolean
        Get
            Return _use_freehand_detail
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("use_freehand_detail",value))
            If _use_freehand_detail <> value Then
                bfound = True
            End If
            if bfound = True then
                _use_freehand_detail = value
                PropertyHasChanged("use_freehand_detail")
            end if
        End Set
    End Property
    ''' <summary>
    ''' String without a length limit, passed to PropertyModify and stored as given.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property freehand_detail_description() As String
        Get
            Return _freehand_detail_description
        End Get
        Set(ByVal Value As String)
            Dim bfound as boolean=false
            value=CStr(PropertyModify("freehand_detail_description",value))
            If value Is nothing then
                If _freehand_detail_description IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_freehand_detail_description) Then
                bfound = True
            End if
            if bfound = True then
                _freehand_detail_description = value
                PropertyHasChanged("freehand_detail_description")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a C_PROJECTS row, following the advertno pattern.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property projectno() As System.Nullable(Of Integer )
        Get
            return _projectno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("projectno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _projectno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_projectno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to C_PROJECTS; a missing project throws and leaves projectno
                    ' unchanged.
                    If Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the C_PROJECTS row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Project() As melredor.Common.C_Projects
        Get
            If Not _projectno.HasValue Then Return Nothing
            If _Project Is Nothing Then
                If __AutoLoad Then
                    loadProject()
                Else
                    Throw New System.Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            return _Project
        End Get
    End Property
    
    Public ReadOnly property projectno_NiceID() as String
        Get
            If Not projectno.HasValue Then Return Nothing
            Dim t = projectno
            return t.ToString
        End Get
    End Property

    Public Function isloadedProject() As Boolean
            If _Project Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadProject()
            _Project = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for C_PROJECTS.
    ''' </summary>
    Public Sub loadProject(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadProject")
                End If
            End If

            If Not _projectno.HasValue Then
                _Project = Nothing
                Return
            End If

            If Not _Project Is Nothing AndAlso Not reload AndAlso CType(_Project, melredor.DD.Common.C_Projects).__primarykey = _projectno Then Return

            IF cached Then
            _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
      Else
             _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for C_PROJECTS.
        ''' </summary>
        Public Sub setProject(ob As melredor.Common.C_Projects)
            Dim bFound As Boolean
            If isloadedProject() Then
                If Not Project Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Project = ob
            If ob Is Nothing Then
                _projectno = Nothing
            ElseIf _projectno.HasValue AndAlso _projectno = CType(ob, melredor.DD.Common.C_Projects).__primarykey Then
            Else
                _projectno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Projects).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("projectno")
        End Sub
        
    ''' <summary>
    ''' Same Boolean pattern for is_estimate.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property is_estimate() As Boolean
        Get
            Return _is_estimate
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("is_estimate",value))
            If _is_estimate <> value Then
                bfound = True
            End If
            if bfound = True then
                _is_estimate = value
                PropertyHasChanged("is_estimate")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a C_CURRENCY row, following the advertno pattern.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property currencyno() As System.Nullable(Of Integer )
        Get
            return _currencyno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("currencyno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _currencyno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_currencyno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to C_CURRENCY; currency_roe_default is not changed when the
                    ' currency changes.
                    If Not _ddx.Exists(Of melredor.Common.C_Currency)(value) Then Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Currency = Nothing
                _currencyno = value
                PropertyHasChanged("currencyno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the C_CURRENCY row.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly  Property Currency() As melredor.Common.C_Currency
        Get
            If Not _currencyno.HasValue Then Return Nothing
            If _Currency Is Nothing Then
                If __AutoLoad Then
                    loadCurrency()
                Else
                    Throw New System.Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                End If
            End If
            return _Currency
        End Get
    End Property
    
    Public ReadOnly property currencyno_NiceID() as String
        Get
            If Not currencyno.HasValue Then Return Nothing
            Dim t = currencyno
            return t.ToString
        End Get
    End Property

    Public Function isloadedCurrency() As Boolean
            If _Currency Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadCurrency()
            _Currency = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for C_CURRENCY.
    ''' </summary>
    Public Sub loadCurrency(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadCurrency")
                End If
            End If

            If Not _currencyno.HasValue Then
                _Currency = Nothing
                Return
            End If

            If Not _Currency Is Nothing AndAlso Not reload AndAlso CType(_Currency, melredor.DD.Common.C_Currency).__primarykey = _currencyno Then Return

            IF cached Then
            _Currency = ddx.LoadCached(Of melredor.Common.C_Currency)(_currencyno)
      Else
             _Currency = ddx.Load(Of melredor.Common.C_Currency)(_currencyno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for C_CURRENCY.
        ''' </summary>
        Public Sub setCurrency(ob As melredor.Common.C_Currency)
            Dim bFound As Boolean
            If isloadedCurrency() Then
                If Not Currency Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Currency = ob
            If ob Is Nothing Then
                _currencyno = Nothing
            ElseIf _currencyno.HasValue AndAlso _currencyno = CType(ob, melredor.DD.Common.C_Currency).__primarykey Then
            Else
                _currencyno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Currency).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("currencyno")
        End Sub
        
    ''' <summary>
    ''' Same decimal pattern with precision 12 and scale 2, so the value is held to two decimal
    ''' places by its column.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property currency_roe_default() As Decimal 
        Get
            Return _currency_roe_default
        End Get
        Set(ByVal Value As Decimal )
            Dim bfound as boolean=false
            If value >Main.MaxValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2) 
            End If
            If value < Main.MinValuePrecisionScale(12,2) Then
                If _ddx Is nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2) 
            End If
            value=CDec(PropertyModify("currency_roe_default",value))
            If _currency_roe_default <> value Then
                bfound = True
            End If
            if bfound = True then
                _currency_roe_default = value
                PropertyHasChanged("currency_roe_default")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean pattern; nothing in this class reads this flag.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property allow_abovemaxdiscount() As Boolean
        Get
            Return _allow_abovemaxdiscount
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("allow_abovemaxdiscount",value))
            If _allow_abovemaxdiscount <> value Then
                bfound = True
            End If
            if bfound = True then
                _allow_abovemaxdiscount = value
                PropertyHasChanged("allow_abovemaxdiscount")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean pattern for allow_belowcost.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property allow_belowcost() As Boolean
        Get
            Return _allow_belowcost
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("allow_belowcost",value))
            If _allow_belowcost <> value Then
                bfound = True
            End If
            if bfound = True then
                _allow_belowcost = value
                PropertyHasChanged("allow_belowcost")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean pattern for allow_belowminstgroupmarkup.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property allow_belowminstgroupmarkup() As Boolean
        Get
            Return _allow_belowminstgroupmarkup
        End Get
        Set(ByVal Value As Boolean)
            Dim bfound as boolean=false
            value=CBool(PropertyModify("allow_belowminstgroupmarkup",value))
            If _allow_belowminstgroupmarkup <> value Then
                bfound = True
            End If
            if bfound = True then
                _allow_belowminstgroupmarkup = value
                PropertyHasChanged("allow_belowminstgroupmarkup")
            end if
        End Set
    End Property
    ''' <summary>
    ''' Nullable key for a DBMASTERADDRESS row. The delivery address key points to the same table,
    ''' but each keeps its own cached object.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property customer_billing_addressno() As System.Nullable(Of Integer )
        Get
            return _customer_billing_addressno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("customer_billing_addressno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _customer_billing_addressno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_customer_billing_addressno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to DBMASTERADDRESS; it checks only that the row exists, not
                    ' that it belongs to the customer in custno.
                    If Not _ddx.Exists(Of melredor.Customer.Dbmasteraddress)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Customer_Billing_Address = Nothing
                _customer_billing_addressno = value
                PropertyHasChanged("customer_billing_addressno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the billing address row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly  Property Customer_Billing_Address() As melredor.Customer.Dbmasteraddress
        Get
            If Not _customer_billing_addressno.HasValue Then Return Nothing
            If _Customer_Billing_Address Is Nothing Then
                If __AutoLoad Then
                    loadCustomer_Billing_Address()
                Else
                    Throw New System.Exception("Attempted to access Customer_Billing_Address before calling loadCustomer_Billing_Address [DBMASTERADDRESS]")
                End If
            End If
            return _Customer_Billing_Address
        End Get
    End Property
    
    Public ReadOnly property customer_billing_addressno_NiceID() as String
        Get
            If Not customer_billing_addressno.HasValue Then Return Nothing
            Dim t = customer_billing_addressno
            return t.ToString
        End Get
    End Property

    Public Function isloadedCustomer_Billing_Address() As Boolean
            If _Customer_Billing_Address Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadCustomer_Billing_Address()
            _Customer_Billing_Address = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for the billing DBMASTERADDRESS row.
    ''' </summary>
    Public Sub loadCustomer_Billing_Address(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadCustomer_Billing_Address")
                End If
            End If

            If Not _customer_billing_addressno.HasValue Then
                _Customer_Billing_Address = Nothing
                Return
            End If

            If Not _Customer_Billing_Address Is Nothing AndAlso Not reload AndAlso CType(_Customer_Billing_Address, melredor.DD.Customer.Dbmasteraddress).__primarykey = _customer_billing_addressno Then Return

            IF cached Then
            _Customer_Billing_Address = ddx.LoadCached(Of melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
      Else
             _Customer_Billing_Address = ddx.Load(Of melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for the billing address; the address is not checked against custno.
        ''' </summary>
        Public Sub setCustomer_Billing_Address(ob As melredor.Customer.Dbmasteraddress)
            Dim bFound As Boolean
            If isloadedCustomer_Billing_Address() Then
                If Not Customer_Billing_Address Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Customer_Billing_Address = ob
            If ob Is Nothing Then
                _customer_billing_addressno = Nothing
            ElseIf _customer_billing_addressno.HasValue AndAlso _customer_billing_addressno = CType(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey Then
            Else
                _customer_billing_addressno = Convert.ToInt32(CType(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("customer_billing_addressno")
        End Sub
        
    ''' <summary>
    ''' Nullable DBMASTERADDRESS key for delivery; its cached object carries the Object suffix to
    ''' keep it apart from the text field customer_delivery_address.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable  Property customer_delivery_addressno() As System.Nullable(Of Integer )
        Get
            return _customer_delivery_addressno
        End Get
        Set(ByVal Value As System.Nullable(Of Integer))
            IF value=0 Then
                value=nothing
            End IF

            Dim bfound as boolean=false
            value=CType(PropertyModify("customer_delivery_addressno",value),System.Nullable(Of Integer))
            If value Is nothing Then
                If _customer_delivery_addressno IsNot nothing Then
                    bfound = True
                End If
            ElseIf Not value.Equals(_customer_delivery_addressno) Then
                bfound = True
            End If
            if bfound = True then
                If _ddx IsNot nothing AndAlso Not value Is nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The lookup goes to DBMASTERADDRESS, the same table as the billing address
                    ' check.
                    If Not _ddx.Exists(Of melredor.Customer.Dbmasteraddress)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Quote]", value))
                End If
                _Customer_Delivery_Address_Object = Nothing
                _customer_delivery_addressno = value
                PropertyHasChanged("customer_delivery_addressno")
            end if

        End Set
    End Property

    ''' <summary>
    ''' Same lazy rules as Advert for the delivery address row.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly  Property Customer_Delivery_Address_Object() As melredor.Customer.Dbmasteraddress
        Get
            If Not _customer_delivery_addressno.HasValue Then Return Nothing
            If _Customer_Delivery_Address_Object Is Nothing Then
                If __AutoLoad Then
                    loadCustomer_Delivery_Address_Object()
                Else
                    Throw New System.Exception("Attempted to access Customer_Delivery_Address_Object before calling loadCustomer_Delivery_Address_Object [DBMASTERADDRESS]")
                End If
            End If
            return _Customer_Delivery_Address_Object
        End Get
    End Property
    
    Public ReadOnly property customer_delivery_addressno_NiceID() as String
        Get
            If Not customer_delivery_addressno.HasValue Then Return Nothing
            Dim t = customer_delivery_addressno
            return t.ToString
        End Get
    End Property

    Public Function isloadedCustomer_Delivery_Address_Object() As Boolean
            If _Customer_Delivery_Address_Object Is Nothing Then Return False
            return True
            End Function


        Public Sub unloadCustomer_Delivery_Address_Object()
            _Customer_Delivery_Address_Object = Nothing
        End Sub
    ''' <summary>
    ''' Same steps as loadAdvert for the delivery DBMASTERADDRESS row.
    ''' </summary>
    Public Sub loadCustomer_Delivery_Address_Object(Optional reload As Boolean = False,optional cached as Boolean=False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadCustomer_Delivery_Address_Object")
                End If
            End If

            If Not _customer_delivery_addressno.HasValue Then
                _Customer_Delivery_Address_Object = Nothing
                Return
            End If

            If Not _Customer_Delivery_Address_Object Is Nothing AndAlso Not reload AndAlso CType(_Customer_Delivery_Address_Object, melredor.DD.Customer.Dbmasteraddress).__primarykey = _customer_delivery_addressno Then Return

            IF cached Then
            _Customer_Delivery_Address_Object = ddx.LoadCached(Of melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
      Else
             _Customer_Delivery_Address_Object = ddx.Load(Of melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
            End If
        End Sub

        ''' <summary>
        ''' Same as setAdvert for the delivery address; the free-text customer_delivery_address is
        ''' left unchanged.
        ''' </summary>
        Public Sub setCustomer_Delivery_Address_Object(ob As melredor.Customer.Dbmasteraddress)
            Dim bFound As Boolean
            If isloadedCustomer_Delivery_Address_Object() Then
                If Not Customer_Delivery_Address_Object Is ob Then bFound = True
            Else
                bFound = True
            End If
            _Customer_Delivery_Address_Object = ob
            If ob Is Nothing Then
                _customer_delivery_addressno = Nothing
            ElseIf _customer_delivery_addressno.HasValue AndAlso _customer_delivery_addressno = CType(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey Then
            Else
                _customer_delivery_addressno = Convert.ToInt32(CType(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey)
                bFound = True
            End If
         

            If bFound Then PropertyHasChanged("customer_delivery_addressno")
        End Sub
        

  #End Region

  #Region "FromDictionary/ToDictionary"
    ''' <summary>
    ''' Builds the name-to-type map handed to SanitizeDictionary, a new dictionary on each call. Its
    ''' keys follow the dictionary names _FromDictionary reads, including howrequested, howwon and
    ''' edituser, plus an entry under each related-object name mapped to Nullable(Of Integer). The
    ''' 56 given to the constructor is only a starting capacity; the map holds 73 entries and grows
    ''' past it.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim d = New Dictionary(Of String, System.Type)(56)
        d("quoteno")=getType(integer)
        d("quotepaytype")=getType(String)
        d("advertno")=getType(System.Nullable(Of Integer))
        d("Advert")=getType(System.Nullable(Of Integer))
        d("branchno")=getType(System.Nullable(Of Integer))
        d("Branch")=getType(System.Nullable(Of Integer))
        d("checkbyno")=getType(System.Nullable(Of Integer))
        d("Checkby")=getType(System.Nullable(Of Integer))
        d("completed")=getType(Boolean)
        d("contact")=getType(String)
        d("custno")=getType(System.Nullable(Of Integer))
        d("Cust")=getType(System.Nullable(Of Integer))
        d("dateclose_estimated")=getType(System.Nullable(Of DateTime))
        d("datecompleted")=getType(System.Nullable(Of DateTime))
        d("datefollowup")=getType(System.Nullable(Of DateTime))
        d("datequote")=getType(System.Nullable(Of DateTime))
        d("editdate")=getType(System.Nullable(Of DateTime))
        d("employeeno")=getType(System.Nullable(Of Integer))
        d("Employee")=getType(System.Nullable(Of Integer))
        d("howrequested")=getType(System.Nullable(Of Integer))
        d("Howrequested")=getType(System.Nullable(Of Integer))
        d("howwon")=getType(System.Nullable(Of Integer))
        d("Howwon")=getType(System.Nullable(Of Integer))
        d("invoiceno")=getType(System.Nullable(Of Integer))
        d("Invoice")=getType(System.Nullable(Of Integer))
        d("jobno")=getType(System.Nullable(Of Integer))
        d("Job")=getType(System.Nullable(Of Integer))
        d("namefetch")=getType(String)
        d("nota")=getType(String)
        d("nota2")=getType(String)
        d("orderno")=getType(String)
        d("probability")=getType(decimal)
        d("quoteamt")=getType(decimal)
        d("quotecardtypeno")=getType(integer)
        d("statusno")=getType(System.Nullable(Of Integer))
        d("Status")=getType(System.Nullable(Of Integer))
        d("timepromised")=getType(System.Nullable(Of DateTime))
        d("typeno")=getType(System.Nullable(Of Integer))
        d("Type")=getType(System.Nullable(Of Integer))
        d("edituser")=getType(System.Nullable(Of Integer))
        d("Edituser")=getType(System.Nullable(Of Integer))
        d("is_won")=getType(Boolean)
        d("is_proforma")=getType(Boolean)
        d("is_order")=getType(Boolean)
        d("total_inc")=getType(decimal)
        d("total_exc")=getType(decimal)
        d("total_tax")=getType(decimal)
        d("contact_number")=getType(String)
        d("contact_email")=getType(String)
        d("customer_address")=getType(String)
        d("customer_delivery_address")=getType(String)
        d("is_template")=getType(Boolean)
        d("custom_str_1")=getType(String)
        d("custom_str_2")=getType(String)
        d("custom_int_1")=getType(integer)
        d("custom_int_2")=getType(integer)
        d("taxsystemno")=getType(System.Nullable(Of Integer))
        d("Taxsystem")=getType(System.Nullable(Of Integer))
        d("use_freehand_detail")=getType(Boolean)
        d("freehand_detail_description")=getType(String)
        d("projectno")=getType(System.Nullable(Of Integer))
        d("Project")=getType(System.Nullable(Of Integer))
        d("is_estimate")=getType(Boolean)
        d("currencyno")=getType(System.Nullable(Of Integer))
        d("Currency")=getType(System.Nullable(Of Integer))
        d("currency_roe_default")=getType(decimal)
        d("allow_abovemaxdiscount")=getType(Boolean)
        d("allow_belowcost")=getType(Boolean)
        d("allow_belowminstgroupmarkup")=getType(Boolean)
        d("customer_billing_addressno")=getType(System.Nullable(Of Integer))
        d("Customer_Billing_Address")=getType(System.Nullable(Of Integer))
        d("customer_delivery_addressno")=getType(System.Nullable(Of Integer))
        d("Customer_Delivery_Address_Object")=getType(System.Nullable(Of Integer))
        Return d
    End Function

    ''' <summary>
    ''' Shadows the base member of the same name and forwards to SanitizeDictionary with this
    ''' class's _Fields map, so calls through the Quote type use Quote's field types.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields straight from dict and skips the setters: no trimming, clamping,
    ''' 0-to-Nothing step, PropertyModify, existence check or PropertyHasChanged, and the cached
    ''' related objects are not cleared. A missing key leaves its field as it was, and DBNull gives
    ''' 0, False or Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object),optional sanitize as Boolean=false)


        ' With sanitize on, dict is replaced by SanitizeDictionary's result before any field is
        ' read. Without it, each value must convert with CType, or the call throws part-way and
        ' leaves the earlier fields already written.
        If sanitize Then dict=_SanitizeDictionary(dict)
        Dim o As Object=nothing
        ' DBNull gives 0, the value of a quote with no key; the key field is written directly, so
        ' __primarykey changes without the quoteno setter running.
        If dict.TryGetValue("quoteno", o) Then
            If o Is DBNull.Value Then
                _quoteno = 0
            Else
                _quoteno =  CType(o, integer)
            End If
        End If
        If dict.TryGetValue("quotepaytype", o) Then
            If o Is DBNull.Value Then
                _quotepaytype = Nothing
            Else
                _quotepaytype = CType(o, String)
            End If
        End If
        ' A stored 0 stays 0 here, since the 0-to-Nothing step exists only in the setter; a boxed
        ' Integer converts to Nullable(Of Integer) directly.
        If dict.TryGetValue("advertno", o) Then
            If o Is DBNull.Value Then
                _advertno = Nothing
            Else
                _advertno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("checkbyno", o) Then
            If o Is DBNull.Value Then
                _checkbyno = Nothing
            Else
                _checkbyno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        ' DBNull gives False, so a null flag reads as off.
        If dict.TryGetValue("completed", o) Then
            If o Is DBNull.Value Then
                _completed = false
            Else
                _completed =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("contact", o) Then
            If o Is DBNull.Value Then
                _contact = Nothing
            Else
                _contact = CType(o, String)
            End If
        End If
        ' Writing custno here leaves any cached Cust in place; loadCust notices a key mismatch and
        ' fetches again.
        If dict.TryGetValue("custno", o) Then
            If o Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("dateclose_estimated", o) Then
            If o Is DBNull.Value Then
                _dateclose_estimated = Nothing
            Else
                _dateclose_estimated = CType(o,System.Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("datecompleted", o) Then
            If o Is DBNull.Value Then
                _datecompleted = Nothing
            Else
                _datecompleted = CType(o,System.Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("datefollowup", o) Then
            If o Is DBNull.Value Then
                _datefollowup = Nothing
            Else
                _datefollowup = CType(o,System.Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("datequote", o) Then
            If o Is DBNull.Value Then
                _datequote = Nothing
            Else
                _datequote = CType(o,System.Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("editdate", o) Then
            If o Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(o,System.Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("employeeno", o) Then
            If o Is DBNull.Value Then
                _employeeno = Nothing
            Else
                _employeeno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        ' Reads the key howrequested into _howrequestedno; a howrequestedno entry in dict is not
        ' read for this field.
        If dict.TryGetValue("howrequested", o) Then
            If o Is DBNull.Value Then
                _howrequestedno = Nothing
            Else
                _howrequestedno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        ' Reads the key howwon into _howwonno; a howwonno entry is not read.
        If dict.TryGetValue("howwon", o) Then
            If o Is DBNull.Value Then
                _howwonno = Nothing
            Else
                _howwonno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("invoiceno", o) Then
            If o Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("jobno", o) Then
            If o Is DBNull.Value Then
                _jobno = Nothing
            Else
                _jobno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("namefetch", o) Then
            If o Is DBNull.Value Then
                _namefetch = Nothing
            Else
                _namefetch = CType(o, String)
            End If
        End If
        If dict.TryGetValue("nota", o) Then
            If o Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(o, String)
            End If
        End If
        If dict.TryGetValue("nota2", o) Then
            If o Is DBNull.Value Then
                _nota2 = Nothing
            Else
                _nota2 = CType(o, String)
            End If
        End If
        If dict.TryGetValue("orderno", o) Then
            If o Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = CType(o, String)
            End If
        End If
        ' No clamp on this path, unlike _FromSQLReader, which caps decimals at the precision
        ' bound; an out-of-range value is stored as given.
        If dict.TryGetValue("probability", o) Then
            If o Is DBNull.Value Then
                _probability = 0
            Else
                _probability =  CType(o, decimal)
            End If
        End If
        If dict.TryGetValue("quoteamt", o) Then
            If o Is DBNull.Value Then
                _quoteamt = 0
            Else
                _quoteamt =  CType(o, decimal)
            End If
        End If
        If dict.TryGetValue("quotecardtypeno", o) Then
            If o Is DBNull.Value Then
                _quotecardtypeno = 0
            Else
                _quotecardtypeno =  CType(o, integer)
            End If
        End If
        If dict.TryGetValue("statusno", o) Then
            If o Is DBNull.Value Then
                _statusno = Nothing
            Else
                _statusno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("timepromised", o) Then
            If o Is DBNull.Value Then
                _timepromised = Nothing
            Else
                _timepromised = CType(o,System.Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("typeno", o) Then
            If o Is DBNull.Value Then
                _typeno = Nothing
            Else
                _typeno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        ' Reads the key edituser into _edituserno; an edituserno entry is not read.
        If dict.TryGetValue("edituser", o) Then
            If o Is DBNull.Value Then
                _edituserno = Nothing
            Else
                _edituserno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("is_won", o) Then
            If o Is DBNull.Value Then
                _is_won = false
            Else
                _is_won =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("is_proforma", o) Then
            If o Is DBNull.Value Then
                _is_proforma = false
            Else
                _is_proforma =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("is_order", o) Then
            If o Is DBNull.Value Then
                _is_order = false
            Else
                _is_order =  CType(o, Boolean)
            End If
        End If
        ' Totals arrive unchanged; nothing here recomputes one total from the others.
        If dict.TryGetValue("total_inc", o) Then
            If o Is DBNull.Value Then
                _total_inc = 0
            Else
                _total_inc =  CType(o, decimal)
            End If
        End If
        If dict.TryGetValue("total_exc", o) Then
            If o Is DBNull.Value Then
                _total_exc = 0
            Else
                _total_exc =  CType(o, decimal)
            End If
        End If
        If dict.TryGetValue("total_tax", o) Then
            If o Is DBNull.Value Then
                _total_tax = 0
            Else
                _total_tax =  CType(o, decimal)
            End If
        End If
        If dict.TryGetValue("contact_number", o) Then
            If o Is DBNull.Value Then
                _contact_number = Nothing
            Else
                _contact_number = CType(o, String)
            End If
        End If
        If dict.TryGetValue("contact_email", o) Then
            If o Is DBNull.Value Then
                _contact_email = Nothing
            Else
                _contact_email = CType(o, String)
            End If
        End If
        If dict.TryGetValue("customer_address", o) Then
            If o Is DBNull.Value Then
                _customer_address = Nothing
            Else
                _customer_address = CType(o, String)
            End If
        End If
        If dict.TryGetValue("customer_delivery_address", o) Then
            If o Is DBNull.Value Then
                _customer_delivery_address = Nothing
            Else
                _customer_delivery_address = CType(o, String)
            End If
        End If
        If dict.TryGetValue("is_template", o) Then
            If o Is DBNull.Value Then
                _is_template = false
            Else
                _is_template =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("custom_str_1", o) Then
            If o Is DBNull.Value Then
                _custom_str_1 = Nothing
            Else
                _custom_str_1 = CType(o, String)
            End If
        End If
        If dict.TryGetValue("custom_str_2", o) Then
            If o Is DBNull.Value Then
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = CType(o, String)
            End If
        End If
        If dict.TryGetValue("custom_int_1", o) Then
            If o Is DBNull.Value Then
                _custom_int_1 = 0
            Else
                _custom_int_1 =  CType(o, integer)
            End If
        End If
        If dict.TryGetValue("custom_int_2", o) Then
            If o Is DBNull.Value Then
                _custom_int_2 = 0
            Else
                _custom_int_2 =  CType(o, integer)
            End If
        End If
        If dict.TryGetValue("taxsystemno", o) Then
            If o Is DBNull.Value Then
                _taxsystemno = Nothing
            Else
                _taxsystemno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("use_freehand_detail", o) Then
            If o Is DBNull.Value Then
                _use_freehand_detail = false
            Else
                _use_freehand_detail =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("freehand_detail_description", o) Then
            If o Is DBNull.Value Then
                _freehand_detail_description = Nothing
            Else
                _freehand_detail_description = CType(o, String)
            End If
        End If
        If dict.TryGetValue("projectno", o) Then
            If o Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("is_estimate", o) Then
            If o Is DBNull.Value Then
                _is_estimate = false
            Else
                _is_estimate =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("currencyno", o) Then
            If o Is DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("currency_roe_default", o) Then
            If o Is DBNull.Value Then
                _currency_roe_default = 0
            Else
                _currency_roe_default =  CType(o, decimal)
            End If
        End If
        If dict.TryGetValue("allow_abovemaxdiscount", o) Then
            If o Is DBNull.Value Then
                _allow_abovemaxdiscount = false
            Else
                _allow_abovemaxdiscount =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("allow_belowcost", o) Then
            If o Is DBNull.Value Then
                _allow_belowcost = false
            Else
                _allow_belowcost =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("allow_belowminstgroupmarkup", o) Then
            If o Is DBNull.Value Then
                _allow_belowminstgroupmarkup = false
            Else
                _allow_belowminstgroupmarkup =  CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("customer_billing_addressno", o) Then
            If o Is DBNull.Value Then
                _customer_billing_addressno = Nothing
            Else
                _customer_billing_addressno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        ' The last field read; related-object names that _Fields lists, such as Advert or Cust,
        ' are not read by this method.
        If dict.TryGetValue("customer_delivery_addressno", o) Then
            If o Is DBNull.Value Then
                _customer_delivery_addressno = Nothing
            Else
                _customer_delivery_addressno = CType(o,System.Nullable(Of Integer))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inverse of _FromDictionary with the same keys, including howrequested, howwon and edituser,
    ''' so its output can be fed back in. Values are the raw fields: an empty nullable field becomes
    ''' a null entry rather than DBNull, and related objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)(56)
        ' quoteno is written as a plain Integer, so a quote with no key yields 0 here.
        d("quoteno") = _quoteno
        d("quotepaytype") = _quotepaytype
        d("advertno") = _advertno
        d("branchno") = _branchno
        d("checkbyno") = _checkbyno
        d("completed") = _completed
        d("contact") = _contact
        d("custno") = _custno
        d("dateclose_estimated") = _dateclose_estimated
        d("datecompleted") = _datecompleted
        d("datefollowup") = _datefollowup
        d("datequote") = _datequote
        d("editdate") = _editdate
        d("employeeno") = _employeeno
        ' Stored under howrequested to match what _FromDictionary and _FromSQLReader read.
        d("howrequested") = _howrequestedno
        d("howwon") = _howwonno
        d("invoiceno") = _invoiceno
        d("jobno") = _jobno
        d("namefetch") = _namefetch
        d("nota") = _nota
        d("nota2") = _nota2
        d("orderno") = _orderno
        d("probability") = _probability
        d("quoteamt") = _quoteamt
        d("quotecardtypeno") = _quotecardtypeno
        d("statusno") = _statusno
        d("timepromised") = _timepromised
        d("typeno") = _typeno
        ' Stored under edituser to match the readers.
        d("edituser") = _edituserno
        d("is_won") = _is_won
        d("is_proforma") = _is_proforma
        d("is_order") = _is_order
        d("total_inc") = _total_inc
        d("total_exc") = _total_exc
        d("total_tax") = _total_tax
        d("contact_number") = _contact_number
        d("contact_email") = _contact_email
        d("customer_address") = _customer_address
        d("customer_delivery_address") = _customer_delivery_address
        d("is_template") = _is_template
        d("custom_str_1") = _custom_str_1
        d("custom_str_2") = _custom_str_2
        d("custom_int_1") = _custom_int_1
        d("custom_int_2") = _custom_int_2
        d("taxsystemno") = _taxsystemno
        d("use_freehand_detail") = _use_freehand_detail
        d("freehand_detail_description") = _freehand_detail_description
        d("projectno") = _projectno
        d("is_estimate") = _is_estimate
        d("currencyno") = _currencyno
        d("currency_roe_default") = _currency_roe_default
        d("allow_abovemaxdiscount") = _allow_abovemaxdiscount
        d("allow_belowcost") = _allow_belowcost
        d("allow_belowminstgroupmarkup") = _allow_belowminstgroupmarkup
        d("customer_billing_addressno") = _customer_billing_addressno
        d("customer_delivery_addressno") = _customer_delivery_addressno
        Return d
    End Function
    ''' <summary>
    ''' Fills fields from the reader's current row using colidx, a column-name-to-ordinal map; a
    ''' column not in the map leaves its field unchanged, and IsDBNull is tested first so nulls
    ''' become 0, False or Nothing. Like _FromDictionary it skips the setters and keeps cached
    ''' related objects.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As system.data.IDataReader,colidx as Dictionary(Of String, Integer))
        ' i is reused as the TryGetValue out slot for every column, so each lookup overwrites the
        ' previous ordinal.
        Dim i As Integer = 0
        If colidx.TryGetValue("quoteno", i) Then
            If reader.IsDBNull(i)
                _quoteno = 0
            Else
                ' GetInt32 expects an integer column; the typed getter throws if the provider
                ' cannot return that type, stopping the load part-way.
                _quoteno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("quotepaytype", i) Then
            If reader.IsDBNull(i)
                _quotepaytype = Nothing
            Else
                _quotepaytype = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("advertno", i) Then
            If reader.IsDBNull(i)
                _advertno = Nothing
            Else
                _advertno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i)
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("checkbyno", i) Then
            If reader.IsDBNull(i)
                _checkbyno = Nothing
            Else
                _checkbyno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("completed", i) Then
            If reader.IsDBNull(i)
                _completed = False
            Else
                _completed = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("contact", i) Then
            If reader.IsDBNull(i)
                _contact = Nothing
            Else
                _contact = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i)
                _custno = Nothing
            Else
                _custno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("dateclose_estimated", i) Then
            If reader.IsDBNull(i)
                _dateclose_estimated = Nothing
            Else
                _dateclose_estimated = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("datecompleted", i) Then
            If reader.IsDBNull(i)
                _datecompleted = Nothing
            Else
                _datecompleted = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("datefollowup", i) Then
            If reader.IsDBNull(i)
                _datefollowup = Nothing
            Else
                _datefollowup = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("datequote", i) Then
            If reader.IsDBNull(i)
                _datequote = Nothing
            Else
                _datequote = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i)
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("employeeno", i) Then
            If reader.IsDBNull(i)
                _employeeno = Nothing
            Else
                _employeeno = reader.GetInt32(i)
            End If
        End If
        ' The column name is howrequested, matching the dictionary key rather than the property
        ' name.
        If colidx.TryGetValue("howrequested", i) Then
            If reader.IsDBNull(i)
                _howrequestedno = Nothing
            Else
                _howrequestedno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("howwon", i) Then
            If reader.IsDBNull(i)
                _howwonno = Nothing
            Else
                _howwonno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("invoiceno", i) Then
            If reader.IsDBNull(i)
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("jobno", i) Then
            If reader.IsDBNull(i)
                _jobno = Nothing
            Else
                _jobno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("namefetch", i) Then
            If reader.IsDBNull(i)
                _namefetch = Nothing
            Else
                _namefetch = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i)
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota2", i) Then
            If reader.IsDBNull(i)
                _nota2 = Nothing
            Else
                _nota2 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("orderno", i) Then
            If reader.IsDBNull(i)
                _orderno = Nothing
            Else
                _orderno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("probability", i) Then
            If reader.IsDBNull(i)
                _probability = 0
            Else
                ' Only the upper bound is applied here; a value below MinValuePrecisionScale(5,2)
                ' is kept as read.
                _probability = Math.min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(5,2))
            End If
        End If
        If colidx.TryGetValue("quoteamt", i) Then
            If reader.IsDBNull(i)
                _quoteamt = 0
            Else
                ' Caps quoteamt at the precision 12, scale 2 maximum; no lower bound is applied on
                ' this path.
                _quoteamt = Math.min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("quotecardtypeno", i) Then
            If reader.IsDBNull(i)
                _quotecardtypeno = 0
            Else
                _quotecardtypeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("statusno", i) Then
            If reader.IsDBNull(i)
                _statusno = Nothing
            Else
                _statusno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("timepromised", i) Then
            If reader.IsDBNull(i)
                _timepromised = Nothing
            Else
                _timepromised = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("typeno", i) Then
            If reader.IsDBNull(i)
                _typeno = Nothing
            Else
                _typeno = reader.GetInt32(i)
            End If
        End If
        ' The column name is edituser, matching the dictionary key.
        If colidx.TryGetValue("edituser", i) Then
            If reader.IsDBNull(i)
                _edituserno = Nothing
            Else
                _edituserno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_won", i) Then
            If reader.IsDBNull(i)
                _is_won = False
            Else
                _is_won = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_proforma", i) Then
            If reader.IsDBNull(i)
                _is_proforma = False
            Else
                _is_proforma = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_order", i) Then
            If reader.IsDBNull(i)
                _is_order = False
            Else
                _is_order = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("total_inc", i) Then
            If reader.IsDBNull(i)
                _total_inc = 0
            Else
                ' Each total is capped separately at the precision 12, scale 2 maximum.
                _total_inc = Math.min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("total_exc", i) Then
            If reader.IsDBNull(i)
                _total_exc = 0
            Else
                _total_exc = Math.min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("total_tax", i) Then
            If reader.IsDBNull(i)
                _total_tax = 0
            Else
                _total_tax = Math.min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("contact_number", i) Then
            If reader.IsDBNull(i)
                _contact_number = Nothing
            Else
                _contact_number = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("contact_email", i) Then
            If reader.IsDBNull(i)
                _contact_email = Nothing
            Else
                _contact_email = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("customer_address", i) Then
            If reader.IsDBNull(i)
                _customer_address = Nothing
            Else
                _customer_address = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("customer_delivery_address", i) Then
            If reader.IsDBNull(i)
                _customer_delivery_address = Nothing
            Else
                _customer_delivery_address = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("is_template", i) Then
            If reader.IsDBNull(i)
                _is_template = False
            Else
                _is_template = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("custom_str_1", i) Then
            If reader.IsDBNull(i)
                _custom_str_1 = Nothing
            Else
                _custom_str_1 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("custom_str_2", i) Then
            If reader.IsDBNull(i)
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("custom_int_1", i) Then
            If reader.IsDBNull(i)
                _custom_int_1 = 0
            Else
                _custom_int_1 = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("custom_int_2", i) Then
            If reader.IsDBNull(i)
                _custom_int_2 = 0
            Else
                _custom_int_2 = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("taxsystemno", i) Then
            If reader.IsDBNull(i)
                _taxsystemno = Nothing
            Else
                _taxsystemno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("use_freehand_detail", i) Then
            If reader.IsDBNull(i)
                _use_freehand_detail = False
            Else
                _use_freehand_detail = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("freehand_detail_description", i) Then
            If reader.IsDBNull(i)
                _freehand_detail_description = Nothing
            Else
                _freehand_detail_description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("projectno", i) Then
            If reader.IsDBNull(i)
                _projectno = Nothing
            Else
                _projectno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_estimate", i) Then
            If reader.IsDBNull(i)
                _is_estimate = False
            Else
                _is_estimate = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("currencyno", i) Then
            If reader.IsDBNull(i)
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("currency_roe_default", i) Then
            If reader.IsDBNull(i)
                _currency_roe_default = 0
            Else
                ' Capped at the precision 12, scale 2 maximum like the totals.
                _currency_roe_default = Math.min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12,2))
            End If
        End If
        If colidx.TryGetValue("allow_abovemaxdiscount", i) Then
            If reader.IsDBNull(i)
                _allow_abovemaxdiscount = False
            Else
                _allow_abovemaxdiscount = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("allow_belowcost", i) Then
            If reader.IsDBNull(i)
                _allow_belowcost = False
            Else
                _allow_belowcost = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("allow_belowminstgroupmarkup", i) Then
            If reader.IsDBNull(i)
                _allow_belowminstgroupmarkup = False
            Else
                _allow_belowminstgroupmarkup = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("customer_billing_addressno", i) Then
            If reader.IsDBNull(i)
                _customer_billing_addressno = Nothing
            Else
                _customer_billing_addressno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("customer_delivery_addressno", i) Then
            If reader.IsDBNull(i)
                _customer_delivery_addressno = Nothing
            Else
                ' The last column read; the delivery address object stays as cached until
                ' loadCustomer_Delivery_Address_Object sees the key differ.
                _customer_delivery_addressno = reader.GetInt32(i)
            End If
        End If
    End Sub
  #End Region

  #Region "Variables"
    ''' <summary>
    ''' Row key, 0 until assigned or loaded; __primarykey and __pkcolname refer to it.
    ''' </summary>
    Private _quoteno As integer 
    Private _quotepaytype As String 
    ''' <summary>
    ''' Each nullable key field is paired with a cached related object that starts as Nothing. The
    ''' key setter clears the cache when the key changes; the dictionary and reader loaders write
    ''' the key and leave the cache alone.
    ''' </summary>
    Private _advertno As System.Nullable(Of Integer )
    Private _Advert as melredor.Quote.Quoteadvert=nothing
    Private _branchno As System.Nullable(Of Integer )
    Private _Branch as melredor.Common.C_Branches=nothing
    Private _checkbyno As System.Nullable(Of Integer )
    Private _Checkby as melredor.Employee.Employees=nothing
    Private _completed As Boolean 
    Private _contact As String 'quote contact name
    Private _custno As System.Nullable(Of Integer )
    Private _Cust as melredor.Customer.Dbmaster=nothing
    Private _dateclose_estimated As System.Nullable(Of DateTime)
    Private _datecompleted As System.Nullable(Of DateTime)
    Private _datefollowup As System.Nullable(Of DateTime)
    Private _datequote As System.Nullable(Of DateTime)
    Private _editdate As System.Nullable(Of DateTime)
    Private _employeeno As System.Nullable(Of Integer )
    Private _Employee as melredor.Employee.Employees=nothing
    Private _howrequestedno As System.Nullable(Of Integer )
    Private _Howrequested as melredor.Quote.Quoterequested=nothing
    Private _howwonno As System.Nullable(Of Integer )
    Private _Howwon as melredor.Quote.Quotehowwon=nothing
    Private _invoiceno As System.Nullable(Of Integer )
    Private _Invoice as melredor.Invoice.Inv_Invoice=nothing
    Private _jobno As System.Nullable(Of Integer )
    Private _Job as melredor.Jobcard_.Jobcard=nothing
    Private _namefetch As String 'search field
    Private _nota As String 
    Private _nota2 As String 
    Private _orderno As String 'alphanumeric
    ''' <summary>
    ''' Kept within the precision 5, scale 2 bounds by the setter, and capped at the upper bound by
    ''' _FromSQLReader.
    ''' </summary>
    Private _probability As decimal 
    Private _quoteamt As decimal 
    Private _quotecardtypeno As integer 
    Private _statusno As System.Nullable(Of Integer )
    Private _Status as melredor.Quote.Quotestatus=nothing
    Private _timepromised As System.Nullable(Of DateTime)
    Private _typeno As System.Nullable(Of Integer )
    Private _Type as melredor.Quote.Quotetype=nothing
    Private _edituserno As System.Nullable(Of Integer )
    Private _Edituser as melredor.Employee.Employees=nothing
    Private _is_won As Boolean 
    Private _is_proforma As Boolean 
    Private _is_order As Boolean 
    ''' <summary>
    ''' The three totals are independent fields; no code here keeps them consistent with each other.
    ''' </summary>
    Private _total_inc As decimal 
    Private _total_exc As decimal 
    Private _total_tax As decimal 
    Private _contact_number As String 
    Private _contact_email As String 
    Private _customer_address As String 
    Private _customer_delivery_address As String 
    Private _is_template As Boolean 
    Private _custom_str_1 As String 
    Private _custom_str_2 As String 
    Private _custom_int_1 As integer 
    Private _custom_int_2 As integer 
    Private _taxsystemno As System.Nullable(Of Integer )
    Private _Taxsystem as melredor.Common.C_Tax_System=nothing
    Private _use_freehand_detail As Boolean 
    Private _freehand_detail_description As String 
    Private _projectno As System.Nullable(Of Integer )
    Private _Project as melredor.Common.C_Projects=nothing
    Private _is_estimate As Boolean 
    Private _currencyno As System.Nullable(Of Integer )
    Private _Currency as melredor.Common.C_Currency=nothing
    Private _currency_roe_default As decimal 
    Private _allow_abovemaxdiscount As Boolean 
    Private _allow_belowcost As Boolean 
    Private _allow_belowminstgroupmarkup As Boolean 
    Private _customer_billing_addressno As System.Nullable(Of Integer )
    Private _Customer_Billing_Address as melredor.Customer.Dbmasteraddress=nothing
    Private _customer_delivery_addressno As System.Nullable(Of Integer )
    ''' <summary>
    ''' Cached DBMASTERADDRESS row for customer_delivery_addressno; the Object suffix separates it
    ''' from the text field _customer_delivery_address.
    ''' </summary>
    Private _Customer_Delivery_Address_Object as melredor.Customer.Dbmasteraddress=nothing
#End Region

End Class
End Namespace
