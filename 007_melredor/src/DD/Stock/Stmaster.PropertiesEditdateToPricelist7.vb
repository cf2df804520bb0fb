' Defines a block of Stmaster's serializable columns, from editdate through pricelist7, each as a
' change-tracked property. Every setter runs one pipeline: first it normalises the incoming value
' (zero foreign keys become Nothing, decimals are clamped to a precision/scale range unless the
' context is loading, model is cut to 50 characters). It then passes the value through
' PropertyModify, compares the result with the backing field, and only on a real difference stores
' it and calls PropertyHasChanged. The nullable keys groupno and main_unitno can also check
' through the _ddx context that the referenced Stgroups or Stock_Unit_Price row exists. Each key
' shares state with a lazily filled navigation field that any key change clears. Group and
' Main_Unit fill that field through loadGroup/loadMain_Unit, or throw when __AutoLoad is off and
' nothing was loaded first, while setGroup/setMain_Unit assign the object and the key together.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports ServiceStack.Text

Namespace DD.Stock
Partial Public Class Stmaster
    Inherits DDbase


    <DataMember()> _
    Public Overridable Property editdate() As DateTime?
        Get
            Return _editdate
        End Get
        Set(ByVal value As DateTime?)
            ' A nullable date counts as changed when presence differs or the dates differ; Nothing
            ' over Nothing is no change.
            Dim _changed As Boolean = False
            ' PropertyModify's return replaces the incoming value, so all checks after this line
            ' work on what it hands back rather than on what the caller passed.
            value = PropertyModify("editdate", value)
            If Not value.HasValue Then
                If _editdate.HasValue Then _changed = True
            Else
                ' Nullable Equals compares both presence and the date, so assigning the same
                ' DateTime twice raises no second notification.
                If Not value.Equals(_editdate) Then _changed = True
            End If

            If _changed Then ' only signal a change if the values do not match!
                _editdate = value
                PropertyHasChanged("editdate")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property exported() As Boolean
        Get
            Return _exported
        End Get
        Set(ByVal value As Boolean)
            ' Plain Boolean pattern with no normalisation step: a notification fires only when the
            ' value coming out of PropertyModify actually flips the stored flag.
            Dim _changed As Boolean = False
            value = PropertyModify("exported", value)
            If (_exported <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _exported = value
                PropertyHasChanged("exported")
            End If

        End Set
    End Property
    ''' <summary>
    ''' Nullable key to a Stgroups row, serialized as a column, while the related object itself is
    ''' reached through Group.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property groupno() As Nullable(Of Integer)
        Get
            Return _groupno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' GetValueOrDefault gives 0 for Nothing as well, so both Nothing and 0 become Nothing;
            ' e.g. setting 0 on a row whose key is 4 clears the key and fires a change.
            If value.GetValueOrDefault = 0 Then value = Nothing ' Set ZERO to NULL
            Dim _changed As Boolean = False
            value = PropertyModify("groupno", value)
            If Not value.HasValue Then
                If _groupno.HasValue Then _changed = True
            Else
                If Not value.Equals(_groupno) Then _changed = True
            End If


            If _changed Then ' only signal a change if the values do not match!
                ' The existence lookup runs only when a context is attached, a key is present, the
                ' context is not loading and __checkForeignExists is set; clearing the key never
                ' triggers it.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    ' The throw comes before any field is assigned, so a rejected key leaves
                    ' _groupno and any loaded Group exactly as they were.
                    If Not _ddx.Exists(Of melredor.Stock.Stgroups)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STGROUPS #{0} Does Not Exist In Database [Stmaster]", value))
                    End If
                End If
                ' Dropping the loaded Group stops it pointing at the old row; the next Group read
                ' loads the row for the new key, or throws if __AutoLoad is off.
                _Group = Nothing
                _groupno = value
                PropertyHasChanged("groupno")
            End If

        End Set
    End Property
    <JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Group() As melredor.Stock.Stgroups
        Get
            ' With no key there is no related row, so Nothing is returned without touching the
            ' context or checking __AutoLoad.
            If Not _groupno.HasValue Then Return Nothing
            If _Group Is Nothing Then
                ' loadGroup fills _Group here; if no context is attached it returns quietly under
                ' __AutoLoad, and this getter then returns Nothing instead of throwing.
                If __AutoLoad Then
                    loadGroup()
                Else
                    ' Without __AutoLoad, callers must call loadGroup or setGroup before reading
                    ' Group whenever a key is set.
                    Throw New Exception("Attempted to access Group before calling loadGroup [STGROUPS]")
                End If

            End If
            Return _Group
        End Get
    End Property
    Public ReadOnly Property groupno_NiceID() As String
        Get
            ' Nothing when there is no key, otherwise the integer's text, e.g. 12 gives "12".
            If Not groupno.HasValue Then Return Nothing
            Return groupno.ToString
        End Get
    End Property
    Public Function isloadedGroup() As Boolean
        ' True whenever an object is held, whether it came from loadGroup or setGroup; it does not
        ' compare that object's key with _groupno.
        Return Not _Group Is Nothing
    End Function
    Public Sub unloadGroup()
        ' Forgets only the loaded object and keeps _groupno, so the next Group read loads again or
        ' throws, depending on __AutoLoad.
        _Group = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fetch even when the loaded object already matches the key; cached picks
    ''' LoadCached over Load on the context.
    ''' </summary>
    Public Overloads Sub loadGroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            ' Under __AutoLoad a missing context is tolerated silently, which lets the Group
            ' getter fall back to Nothing; otherwise it is an error.
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGroup")
        End If
        If Not _groupno.HasValue Then
            ' With no key, any previously loaded object is dropped so Group and _groupno stay in
            ' agreement.
            _Group = Nothing
            Return
        End If
        ' Skips the fetch only when an object is loaded, reload is False and its __primarykey
        ' equals the key; e.g. a loaded key 3 with _groupno 3 exits, but after the key becomes 8
        ' the row is fetched again.
        If _Group IsNot Nothing AndAlso Not reload AndAlso (_Group IsNot Nothing AndAlso _Group.__primarykey = _groupno) Then Exit Sub
        If cached Then
            _Group = _ddx.LoadCached(Of melredor.Stock.Stgroups)(_groupno)
        Else
            _Group = _ddx.Load(Of melredor.Stock.Stgroups)(_groupno)
        End If

    End Sub
    ''' <summary>
    ''' Sets the related object and keeps _groupno in step without going through the groupno setter,
    ''' so neither PropertyModify nor the existence check is applied here.
    ''' </summary>
    Public Overloads Sub setGroup(ob As melredor.Stock.Stgroups)
        Dim _changed As Boolean
        ' First guess at a change: nothing loaded yet, or a loaded object other than ob, counts as
        ' changed; the key comparison below can overrule this guess.
        If isloadedGroup() Then
            If Group IsNot ob Then _changed = True Else _changed = False
        Else
            _changed = True
        End If
        _Group = ob
        If ob Is Nothing Then
            ' Passing Nothing clears the key and keeps the first guess, so a notification fires
            ' when nothing was loaded or a loaded object is replaced.
            _groupno = Nothing
        Else
            ' Key equality beats object identity: another instance carrying the same key (5 over
            ' 5) raises nothing, while key 7 over key 5 rewrites _groupno and notifies.
            If _groupno.HasValue AndAlso _groupno = ob.__primarykey Then
                _changed = False
            Else
                _groupno = CType(ob.__primarykey, Nullable(Of Integer))
                _changed = True
            End If
        End If
        ' The notification uses the key's name, so listeners see the same change name as from the
        ' groupno setter.
        If _changed Then PropertyHasChanged("groupno")
    End Sub

    <DataMember()> _
    Public Overridable Property haspic() As Boolean
        Get
            Return _haspic
        End Get
        Set(ByVal value As Boolean)
            ' Same plain Boolean pattern as exported: no clamping and no foreign-key check.
            Dim _changed As Boolean = False
            value = PropertyModify("haspic", value)
            If (_haspic <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _haspic = value
                PropertyHasChanged("haspic")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property height_() As Decimal
        Get
            Return _height_
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Clamping to the bounds that MaxValuePrecisionScale/MinValuePrecisionScale give for
            ' (9, 4) is skipped while the context is loading, so stored values are read back as
            ' they are; with no context attached, clamping always applies.
            If value > MaxValuePrecisionScale(9, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(9, 4)
            If value < MinValuePrecisionScale(9, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(9, 4)
            ' The clamp runs before PropertyModify, so it sees the bounded value; an oversized
            ' input on a row that already holds the upper bound yields no notification.
            value = PropertyModify("height_", value)
            If (_height_ <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _height_ = value
                PropertyHasChanged("height_")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property instock() As Decimal
        Get
            Return _instock
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Same clamp rule as height_, with the (14, 6) bounds.
            If value > MaxValuePrecisionScale(14, 6) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(14, 6)
            If value < MinValuePrecisionScale(14, 6) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(14, 6)
            value = PropertyModify("instock", value)
            If (_instock <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _instock = value
                PropertyHasChanged("instock")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property internalusageitem() As Boolean
        Get
            Return _internalusageitem
        End Get
        Set(ByVal value As Boolean)
            ' Plain Boolean pattern; the literal "internalusageitem" passed to both calls has to
            ' match for the change to be reported under this property's name.
            Dim _changed As Boolean = False
            value = PropertyModify("internalusageitem", value)
            If (_internalusageitem <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _internalusageitem = value
                PropertyHasChanged("internalusageitem")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property is_trade_in() As Boolean
        Get
            Return _is_trade_in
        End Get
        Set(ByVal value As Boolean)
            ' Plain Boolean pattern, with no link to any other flag in this class.
            Dim _changed As Boolean = False
            value = PropertyModify("is_trade_in", value)
            If (_is_trade_in <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _is_trade_in = value
                PropertyHasChanged("is_trade_in")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property isactive() As Boolean
        Get
            Return _isactive
        End Get
        Set(ByVal value As Boolean)
            ' Plain Boolean pattern; setting isactive does not touch any other field here.
            Dim _changed As Boolean = False
            value = PropertyModify("isactive", value)
            If (_isactive <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _isactive = value
                PropertyHasChanged("isactive")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property lastbeforepr() As Decimal
        Get
            Return _lastbeforepr
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Clamped to the (15, 7) bounds, the same pair used by lastpr, maxlevel, minlevel and
            ' minorder.
            If value > MaxValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(15, 7)
            If value < MinValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(15, 7)
            value = PropertyModify("lastbeforepr", value)
            If (_lastbeforepr <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _lastbeforepr = value
                PropertyHasChanged("lastbeforepr")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property lastpr() As Decimal
        Get
            Return _lastpr
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Same (15, 7) clamp as lastbeforepr; the two setters do not read or update each
            ' other.
            If value > MaxValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(15, 7)
            If value < MinValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(15, 7)
            value = PropertyModify("lastpr", value)
            If (_lastpr <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _lastpr = value
                PropertyHasChanged("lastpr")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property length_() As Decimal
        Get
            Return _length_
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Shares the (9, 4) bounds with height_ and mass_kg.
            If value > MaxValuePrecisionScale(9, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(9, 4)
            If value < MinValuePrecisionScale(9, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(9, 4)
            value = PropertyModify("length_", value)
            If (_length_ <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _length_ = value
                PropertyHasChanged("length_")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property main_unitno() As Nullable(Of Integer)
        Get
            Return _main_unitno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' As with groupno, both 0 and Nothing end up as Nothing before PropertyModify runs.
            If value.GetValueOrDefault = 0 Then value = Nothing ' Set ZERO to NULL
            Dim _changed As Boolean = False
            value = PropertyModify("main_unitno", value)
            If Not value.HasValue Then
                If _main_unitno.HasValue Then _changed = True
            Else
                If Not value.Equals(_main_unitno) Then _changed = True
            End If


            If _changed Then ' only signal a change if the values do not match!
                ' Same guarded existence check as groupno, but against Stock_Unit_Price rows.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stmaster]", value))
                    End If
                End If
                ' Clearing the loaded object forces Main_Unit to reload, or throw, for the new
                ' key.
                _Main_Unit = Nothing
                _main_unitno = value
                PropertyHasChanged("main_unitno")
            End If

        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Main_Unit() As melredor.Stock.Stock_Unit_Price
        Get
            ' With no key, Nothing is returned without any load attempt.
            If Not _main_unitno.HasValue Then Return Nothing
            If _Main_Unit Is Nothing Then
                ' Under __AutoLoad a missing context leaves _Main_Unit unset, and this getter
                ' returns Nothing.
                If __AutoLoad Then
                    loadMain_Unit()
                Else
                    Throw New Exception("Attempted to access Main_Unit before calling loadMain_Unit [STOCK_UNIT_PRICE]")
                End If

            End If
            Return _Main_Unit
        End Get
    End Property
    Public ReadOnly Property main_unitno_NiceID() As String
        Get
            ' Nothing for no key, otherwise the integer as text.
            If Not main_unitno.HasValue Then Return Nothing
            Return main_unitno.ToString
        End Get
    End Property
    Public Function isloadedMain_Unit() As Boolean
        ' Reports only that an object is held, not that its key matches _main_unitno.
        Return Not _Main_Unit Is Nothing
    End Function
    Public Sub unloadMain_Unit()
        ' Keeps _main_unitno, so the next Main_Unit read reloads or throws.
        _Main_Unit = Nothing
    End Sub
    Public Overloads Sub loadMain_Unit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            ' Quiet return under __AutoLoad, exception otherwise, matching loadGroup.
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadMain_Unit")
        End If
        If Not _main_unitno.HasValue Then
            _Main_Unit = Nothing
            Return
        End If
        ' Refetches only when nothing is loaded, reload is True, or the loaded object's key
        ' differs from _main_unitno.
        If _Main_Unit IsNot Nothing AndAlso Not reload AndAlso (_Main_Unit IsNot Nothing AndAlso _Main_Unit.__primarykey = _main_unitno) Then Exit Sub
        If cached Then
            ' cached selects the context's LoadCached path; otherwise Load is used.
            _Main_Unit = _ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_main_unitno)
        Else
            _Main_Unit = _ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_main_unitno)
        End If

    End Sub
    ''' <summary>
    ''' Bypasses the main_unitno setter, so no PropertyModify call and no existence check happen.
    ''' </summary>
    Public Overloads Sub setMain_Unit(ob As melredor.Stock.Stock_Unit_Price)
        Dim _changed As Boolean
        If isloadedMain_Unit() Then
            ' A different object than the loaded one counts as a change until the key comparison
            ' below decides.
            If Main_Unit IsNot ob Then _changed = True Else _changed = False
        Else
            _changed = True
        End If
        _Main_Unit = ob
        If ob Is Nothing Then
            _main_unitno = Nothing
        Else
            ' A same-key object replaces the loaded one silently; a new key is written and
            ' reported as main_unitno.
            If _main_unitno.HasValue AndAlso _main_unitno = ob.__primarykey Then
                _changed = False
            Else
                _main_unitno = CType(ob.__primarykey, Nullable(Of Integer))
                _changed = True
            End If
        End If
        If _changed Then PropertyHasChanged("main_unitno")
    End Sub

    <DataMember()> _
    Public Overridable Property mass_kg() As Decimal
        Get
            Return _mass_kg
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Clamped to the (9, 4) bounds, like height_ and length_.
            If value > MaxValuePrecisionScale(9, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(9, 4)
            If value < MinValuePrecisionScale(9, 4) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(9, 4)
            value = PropertyModify("mass_kg", value)
            If (_mass_kg <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _mass_kg = value
                PropertyHasChanged("mass_kg")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property maxlevel() As Decimal
        Get
            Return _maxlevel
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Each level is clamped on its own; nothing here ties maxlevel to minlevel.
            If value > MaxValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(15, 7)
            If value < MinValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(15, 7)
            value = PropertyModify("maxlevel", value)
            If (_maxlevel <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _maxlevel = value
                PropertyHasChanged("maxlevel")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property minlevel() As Decimal
        Get
            Return _minlevel
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Same (15, 7) clamp as maxlevel, with no check against it.
            If value > MaxValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(15, 7)
            If value < MinValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(15, 7)
            value = PropertyModify("minlevel", value)
            If (_minlevel <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _minlevel = value
                PropertyHasChanged("minlevel")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property minorder() As Decimal
        Get
            Return _minorder
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Same (15, 7) clamp and loading exemption as the other quantity fields.
            If value > MaxValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(15, 7)
            If value < MinValuePrecisionScale(15, 7) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(15, 7)
            value = PropertyModify("minorder", value)
            If (_minorder <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _minorder = value
                PropertyHasChanged("minorder")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property model() As String
        Get
            Return _model
        End Get
        Set(ByVal value As String)
            Dim _changed As Boolean = False
            ' Strings over 50 characters are cut to their first 50 before PropertyModify.
            If Not value Is Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                ' Truncation forces a change even if the cut text equals the stored value, so such
                ' an assignment still reassigns and notifies.
                _changed = True
            End If
            value = PropertyModify("model", value)
            If value Is Nothing Then
                If _model IsNot Nothing Then _changed = True
            Else
                ' String Equals is an ordinal, case-sensitive comparison, so "ABC" over "abc"
                ' counts as a change.
                If Not value.Equals(_model) Then _changed = True
            End If


            If _changed Then ' only signal a change if the values do not match!
                _model = value
                PropertyHasChanged("model")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property multiplecreditorno() As Boolean
        Get
            Return _multiplecreditorno
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Plain Boolean pattern with no normalisation.
            value = PropertyModify("multiplecreditorno", value)
            If (_multiplecreditorno <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _multiplecreditorno = value
                PropertyHasChanged("multiplecreditorno")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property multiwarehouseno() As Integer
        Get
            Return _multiwarehouseno
        End Get
        Set(ByVal value As Integer)
            Dim _changed As Boolean = False
            ' Plain Integer, unlike groupno and main_unitno: zero is kept as zero and no existence
            ' check is made.
            value = PropertyModify("multiwarehouseno", value)
            If (_multiwarehouseno <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _multiwarehouseno = value
                PropertyHasChanged("multiwarehouseno")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property nsiitem() As Boolean
        Get
            Return _nsiitem
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Plain Boolean pattern, notified under "nsiitem".
            value = PropertyModify("nsiitem", value)
            If (_nsiitem <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _nsiitem = value
                PropertyHasChanged("nsiitem")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property onorder() As Decimal
        Get
            Return _onorder
        End Get
        Set(ByVal value As Decimal)
            Dim _changed As Boolean = False
            ' Clamped to the (13, 5) bounds, a range used by no other field here.
            If value > MaxValuePrecisionScale(13, 5) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MaxValuePrecisionScale(13, 5)
            If value < MinValuePrecisionScale(13, 5) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then value = MinValuePrecisionScale(13, 5)
            value = PropertyModify("onorder", value)
            If (_onorder <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _onorder = value
                PropertyHasChanged("onorder")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist1() As Boolean
        Get
            Return _pricelist1
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' First of seven parallel flags pricelist1 to pricelist7; each has its own field and
            ' change name, and setting one leaves the others alone.
            value = PropertyModify("pricelist1", value)
            If (_pricelist1 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist1 = value
                PropertyHasChanged("pricelist1")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist2() As Boolean
        Get
            Return _pricelist2
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Same pattern as pricelist1, independent of it.
            value = PropertyModify("pricelist2", value)
            If (_pricelist2 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist2 = value
                PropertyHasChanged("pricelist2")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist3() As Boolean
        Get
            Return _pricelist3
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Same pattern, notified under "pricelist3".
            value = PropertyModify("pricelist3", value)
            If (_pricelist3 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist3 = value
                PropertyHasChanged("pricelist3")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist4() As Boolean
        Get
            Return _pricelist4
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Same pattern, notified under "pricelist4".
            value = PropertyModify("pricelist4", value)
            If (_pricelist4 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist4 = value
                PropertyHasChanged("pricelist4")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist5() As Boolean
        Get
            Return _pricelist5
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Same pattern, notified under "pricelist5".
            value = PropertyModify("pricelist5", value)
            If (_pricelist5 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist5 = value
                PropertyHasChanged("pricelist5")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist6() As Boolean
        Get
            Return _pricelist6
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Same pattern, notified under "pricelist6".
            value = PropertyModify("pricelist6", value)
            If (_pricelist6 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist6 = value
                PropertyHasChanged("pricelist6")
            End If

        End Set
    End Property
    <DataMember()> _
    Public Overridable Property pricelist7() As Boolean
        Get
            Return _pricelist7
        End Get
        Set(ByVal value As Boolean)
            Dim _changed As Boolean = False
            ' Each setter passes its own name as a literal to both PropertyModify and
            ' PropertyHasChanged, so renaming a property means updating both strings.
            value = PropertyModify("pricelist7", value)
            If (_pricelist7 <> value) Then _changed = True

            If _changed Then ' only signal a change if the values do not match!
                _pricelist7 = value
                PropertyHasChanged("pricelist7")
            End If

        End Set
    End Property
End Class

End Namespace
