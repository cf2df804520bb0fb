' Holds a job card's payment amounts, discount, due and rounding figures, voucher and cheque
' numbers, status flags, and three links: a stock bin location, another job card, and a GL
' account. Every setter sends the value through PropertyModify and calls PropertyHasChanged only
' when the stored value actually differs. Decimal amounts are bounded by
' Main.MaxValuePrecisionScale and MinValuePrecisionScale for 12 and 2, unless the context is
' loading. Strings are cut to their column length. Each link keeps an integer id and a cached
' object, which is loaded lazily through the _ddx context, either automatically when __AutoLoad is
' set or by calling its load method first.
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Jobcard_
Partial Public Class Jobcard : Inherits DDbase
#Region "Members"

#End Region
#Region "Properties"
    ''' <summary>
    ''' Setter pipeline shared by every decimal field here: bound the value, pass it through
    ''' PropertyModify, then store it and raise PropertyHasChanged only if it differs from the
    ''' stored value, so assigning the current value raises nothing.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_cheque As Decimal
        Get
            Return _amount_cheque
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            ' Bounding applies whenever there is no context, but it is skipped while _ddx is
            ' loading, so an out-of-range value read from the server is stored unchanged.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' PropertyModify runs after bounding, so whatever it returns is stored without being
            ' checked against the bounds again.
            Value = PropertyModify("amount_cheque", Value)

            ' Decimal equality ignores scale, so assigning 10.50 over a stored 10.5 counts as no
            ' change and raises no event.
            If _amount_cheque <> Value Then changing = True

            If changing Then
                _amount_cheque = Value
                PropertyHasChanged("amount_cheque")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same bound-modify-compare steps as amount_cheque, with its own backing field and change
    ''' name.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_creditcard As Decimal
        Get
            Return _amount_creditcard
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' Both checks use the same 12 and 2 bounds, so a value can be replaced by at most one
            ' of them.
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_creditcard", Value)

            If _amount_creditcard <> Value Then changing = True

            If changing Then
                _amount_creditcard = Value
                PropertyHasChanged("amount_creditcard")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the amount_cheque pattern; the change event carries the name "amount_debitcard".
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_debitcard As Decimal
        Get
            Return _amount_debitcard
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_debitcard", Value)

            If _amount_debitcard <> Value Then changing = True

            If changing Then
                _amount_debitcard = Value
                PropertyHasChanged("amount_debitcard")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same bounding and change rules as the other amounts; nothing here ties it to
    ''' directbank_bankglaccno further down.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_directbank As Decimal
        Get
            Return _amount_directbank
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_directbank", Value)

            If _amount_directbank <> Value Then changing = True

            If changing Then
                _amount_directbank = Value
                PropertyHasChanged("amount_directbank")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal like the other amounts; a value equal to the stored one leaves the event
    ''' unraised.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_onaccount As Decimal
        Get
            Return _amount_onaccount
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_onaccount", Value)

            If _amount_onaccount <> Value Then changing = True

            If changing Then
                _amount_onaccount = Value
                PropertyHasChanged("amount_onaccount")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal; the setter does not compare it against the other payment amounts or against
    ''' due.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_tendered As Decimal
        Get
            Return _amount_tendered
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_tendered", Value)

            If _amount_tendered <> Value Then changing = True

            If changing Then
                _amount_tendered = Value
                PropertyHasChanged("amount_tendered")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal; it is stored independently of voucher_no, and neither setter checks the
    ''' other.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_voucher As Decimal
        Get
            Return _amount_voucher
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_voucher", Value)

            If _amount_voucher <> Value Then changing = True

            If changing Then
                _amount_voucher = Value
                PropertyHasChanged("amount_voucher")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal following the amount_cheque pattern.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_3rdparty_finance As Decimal
        Get
            Return _amount_3rdparty_finance
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_3rdparty_finance", Value)

            If _amount_3rdparty_finance <> Value Then changing = True

            If changing Then
                _amount_3rdparty_finance = Value
                PropertyHasChanged("amount_3rdparty_finance")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal following the amount_cheque pattern.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property amount_other As Decimal
        Get
            Return _amount_other
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("amount_other", Value)

            If _amount_other <> Value Then changing = True

            If changing Then
                _amount_other = Value
                PropertyHasChanged("amount_other")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' String cut to at most 50 characters; Nothing passes the length check untouched and is stored
    ''' as Nothing.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property voucher_no As String
        Get
            Return _voucher_no
        End Get
        Set(ByVal Value As String)

            Dim changing As Boolean = False
            'if value is not nothing check lengths
            If Value IsNot Nothing Then
                ' A 60-character input keeps its first 50 characters, and changing is forced True,
                ' so PropertyHasChanged fires even when those 50 characters match the stored
                ' value.
                If Value.Length > 50 Then ' truncate string
                    Value = Value.Substring(0, 50)
                    changing = True
                End If
            End If
            ' PropertyModify sees the already-truncated text, and its result is not truncated
            ' again.
            Value = PropertyModify("voucher_no", Value)

            ' Nothing over Nothing is no change, while Nothing replacing any string, including an
            ' empty one, is a change.
            If Value Is Nothing Then
                If _voucher_no IsNot Nothing Then changing = True
            Else
                ' String.Equals is ordinal and case-sensitive, so changing "ab12" to "AB12" counts
                ' as a change.
                If Not Value.Equals(_voucher_no) Then changing = True
            End If

            If changing Then
                _voucher_no = Value
                PropertyHasChanged("voucher_no")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' String cut to at most 20 characters, with the same Nothing handling and change rules as
    ''' voucher_no.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property chequeno As String
        Get
            Return _chequeno
        End Get
        Set(ByVal Value As String)

            Dim changing As Boolean = False
            'if value is not nothing check lengths
            If Value IsNot Nothing Then
                ' For example, a 25-character cheque number keeps its first 20 characters and
                ' always raises the change event.
                If Value.Length > 20 Then ' truncate string
                    Value = Value.Substring(0, 20)
                    changing = True
                End If
            End If
            Value = PropertyModify("chequeno", Value)

            If Value Is Nothing Then
                If _chequeno IsNot Nothing Then changing = True
            Else
                If Not Value.Equals(_chequeno) Then changing = True
            End If

            If changing Then
                _chequeno = Value
                PropertyHasChanged("chequeno")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal following the amount_cheque pattern.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property discount_amount As Decimal
        Get
            Return _discount_amount
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("discount_amount", Value)

            If _discount_amount <> Value Then changing = True

            If changing Then
                _discount_amount = Value
                PropertyHasChanged("discount_amount")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same 12 and 2 bounds as the money fields; no percentage range such as 0 to 100 is
    ''' applied here.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property discount_percent As Decimal
        Get
            Return _discount_percent
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("discount_percent", Value)

            If _discount_percent <> Value Then changing = True

            If changing Then
                _discount_percent = Value
                PropertyHasChanged("discount_percent")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal; it is stored as given and is not computed from the payment amounts in this
    ''' setter.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property due As Decimal
        Get
            Return _due
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("due", Value)

            If _due <> Value Then changing = True

            If changing Then
                _due = Value
                PropertyHasChanged("due")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Bounded decimal; negative values down to the lower bound are accepted as they are.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property rounding As Decimal
        Get
            Return _rounding
        End Get
        Set(ByVal Value As Decimal)

            Dim changing As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then ' ignore this fix when loading from server
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("rounding", Value)

            If _rounding <> Value Then changing = True

            If changing Then
                _rounding = Value
                PropertyHasChanged("rounding")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Boolean flag with no bounding: only PropertyModify, a comparison, and an event when the
    ''' value flips.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property cancelled As Boolean
        Get
            Return _cancelled
        End Get
        Set(ByVal Value As Boolean)

            Dim changing As Boolean = False
            Value = PropertyModify("cancelled", Value)

            If _cancelled <> Value Then changing = True

            If changing Then
                _cancelled = Value
                PropertyHasChanged("cancelled")
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' Id of the linked Stock.Stbinlocations row; the Bin property and the loadBin and setBin
    ''' members keep the cached object in step with it.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property binno As Nullable(Of Integer)
        Get
            Return _binno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            ' 0 is treated as no link and becomes Nothing; for a Nothing input the comparison
            ' gives Nothing, so the If does not fire and Nothing stays.
            If Value = 0 Then Value = Nothing
            Dim changing As Boolean = False
            Value = PropertyModify("binno", Value)

            ' A change is a switch between set and unset, or a different integer; for example, 4
            ' to 4 raises nothing and 4 to 9 does.
            If Not Value.HasValue Then
                If _binno.HasValue Then changing = True
            ElseIf Not Value.Equals(_binno) Then
                changing = True
            End If

            If changing Then
                ' The existence lookup runs only with a context, a non-null id, no load in
                ' progress and __checkForeignExists on; a failed lookup throws before any field is
                ' touched, so the old id and cached object remain.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stbinlocations)(Value) Then Throw New DatabaseNotFoundException(String.Format("STBINLOCATIONS #{0} Does Not Exist In Database [Jobcard]", Value))
                End If
                ' Dropping the cached object makes the next Bin access load the row for the new id
                ' instead of returning the old one.
                _Bin = Nothing 'clear _ob
                _binno = Value
                PropertyHasChanged("binno")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazily loaded object for binno; it is excluded from data-contract and JSON serialization, so
    ''' only the id travels.
    ''' </summary>
    <Browsable(True)>
    <IgnoreDataMember()>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Bin As Global.melredor.Stock.Stbinlocations
        Get
            ' Without an id this returns Nothing and never touches the context.
            If Not _binno.HasValue Then Return Nothing
            If _Bin Is Nothing Then ' not already loaded
                ' With __AutoLoad on, loadBin is called, and it can still leave _Bin as Nothing
                ' when there is no context, so callers may get Nothing even though binno is set.
                If __AutoLoad Then
                    loadBin()
                Else
                    Throw New Exception("Attempted to access Bin before calling loadBin [STBINLOCATIONS]")
                End If
            End If
            Return _Bin
        End Get
    End Property
    ''' <summary>
    ''' Text form of binno, or Nothing when no bin is linked.
    ''' </summary>
    Public ReadOnly Property binno_NiceID As String
        Get
            If Not binno.HasValue Then Return Nothing
            Return binno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached, not whether binno is set.
    ''' </summary>
    Public Function isloadedBin() As Boolean
        If _Bin Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops the cached object but keeps binno, so the next Bin access reloads or throws depending
    ''' on __AutoLoad.
    ''' </summary>
    Public Sub unloadBin()
        If _Bin Is Nothing Then Exit Sub
        _Bin = Nothing
    End Sub
    ''' <summary>
    ''' Loads the bin for binno; reload forces a fresh fetch, and cached selects ddx.LoadCached over
    ''' ddx.Load.
    ''' </summary>
    Public Sub loadBin(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        'if reload is false, check if already loaded. if loaded exit
        If Not _binno.HasValue Then
            _Bin = Nothing
            Exit Sub
        End If

        ' Without reload, the fetch is skipped only when the cached object's __primarykey equals
        ' binno; a mismatched cached object is replaced.
        If Not _Bin Is Nothing Then
            If Not reload Then
                If _Bin IsNot Nothing AndAlso
                    Not (_Bin.__primarykey <> _binno) Then Exit Sub
            End If
        End If
        ' A missing context is silently tolerated under __AutoLoad, which lets the Bin getter fall
        ' through; otherwise it is an error.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBin")
            End If
        End If
        If cached Then
            _Bin = ddx.LoadCached(Of Global.melredor.Stock.Stbinlocations)(_binno)
        Else
            _Bin = ddx.Load(Of Global.melredor.Stock.Stbinlocations)(_binno)
        End If
    End Sub
    ''' <summary>
    ''' Sets the object and the id together, bypassing the binno setter, so neither PropertyModify
    ''' nor the existence check runs.
    ''' </summary>
    Public Sub setBin(ob As Global.melredor.Stock.Stbinlocations)
        Dim changing As Boolean
        ' When an object is already cached, a change starts as a reference comparison with it;
        ' when nothing is cached, it starts as True.
        If isloadedBin() Then
            changing = (Bin IsNot ob)
        Else : changing = True
        End If
        _Bin = ob
        ' Passing Nothing clears the id; the event then fires if a different object was cached or
        ' if nothing was cached at all.
        If ob Is Nothing Then
            _binno = Nothing
        ElseIf _binno IsNot Nothing AndAlso _binno.Equals(ob.__primarykey) Then
            changing = False
        Else
            _binno = Convert.ToInt32(ob.__primarykey)
            changing = True
        End If
        ' The event is raised under the id's name, "binno", so listeners see it as an id change.
        If changing Then
            PropertyHasChanged("binno")
        End If
    End Sub

    ''' <summary>
    ''' Boolean flag with the same modify-compare-raise steps as cancelled.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property is_ready_for_collection As Boolean
        Get
            Return _is_ready_for_collection
        End Get
        Set(ByVal Value As Boolean)

            Dim changing As Boolean = False
            Value = PropertyModify("is_ready_for_collection", Value)

            If _is_ready_for_collection <> Value Then changing = True

            If changing Then
                _is_ready_for_collection = Value
                PropertyHasChanged("is_ready_for_collection")
            Else
            End If
        End Set
    End Property

    ''' <summary>
    ''' Id of another Jobcard, checked against the same Jobcard type; 0 maps to Nothing, and a
    ''' failed existence check throws before anything is stored.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property comeback_ofno As Nullable(Of Integer)
        Get
            Return _comeback_ofno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            If Value = 0 Then Value = Nothing
            Dim changing As Boolean = False
            Value = PropertyModify("comeback_ofno", Value)

            If Not Value.HasValue Then
                If _comeback_ofno.HasValue Then changing = True
            ElseIf Not Value.Equals(_comeback_ofno) Then
                changing = True
            End If

            If changing Then
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(Value) Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Jobcard]", Value))
                End If
                ' Clearing the cached job card keeps Comeback_Of from returning the card for the
                ' previous id.
                _Comeback_Of = Nothing 'clear _ob
                _comeback_ofno = Value
                PropertyHasChanged("comeback_ofno")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazily loaded Jobcard for comeback_ofno, excluded from serialization; it returns Nothing
    ''' without an id and throws when it is not loaded and __AutoLoad is off.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore()>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Comeback_Of As Global.melredor.Jobcard_.Jobcard
        Get
            If Not _comeback_ofno.HasValue Then Return Nothing
            If _Comeback_Of Is Nothing Then ' not already loaded
                If __AutoLoad Then
                    loadComeback_Of()
                Else
                    Throw New Exception("Attempted to access Comeback_Of before calling loadComeback_Of [JOBCARD]")
                End If
            End If
            Return _Comeback_Of
        End Get
    End Property
    ''' <summary>
    ''' Text form of comeback_ofno, or Nothing when it is unset.
    ''' </summary>
    Public ReadOnly Property comeback_ofno_NiceID As String
        Get
            If Not comeback_ofno.HasValue Then Return Nothing
            Return comeback_ofno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' True only while a Jobcard object is cached for the link.
    ''' </summary>
    Public Function isloadedComeback_Of() As Boolean
        If _Comeback_Of Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Forgets the cached job card without touching comeback_ofno.
    ''' </summary>
    Public Sub unloadComeback_Of()
        If _Comeback_Of Is Nothing Then Exit Sub
        _Comeback_Of = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the referenced Jobcard; the loaded card's own links remain unloaded until they are
    ''' requested on it.
    ''' </summary>
    Public Sub loadComeback_Of(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        'if reload is false, check if already loaded. if loaded exit
        If Not _comeback_ofno.HasValue Then
            _Comeback_Of = Nothing
            Exit Sub
        End If

        ' A cached card whose __primarykey still equals comeback_ofno is kept unless reload is
        ' True.
        If Not _Comeback_Of Is Nothing Then
            If Not reload Then
                If _Comeback_Of IsNot Nothing AndAlso
                    Not (_Comeback_Of.__primarykey <> _comeback_ofno) Then Exit Sub
            End If
        End If
        ' No context means a quiet exit under __AutoLoad, otherwise an exception naming this
        ' loader.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadComeback_Of")
            End If
        End If
        ' The cached flag chooses ddx.LoadCached instead of a fresh ddx.Load.
        If cached Then
            _Comeback_Of = ddx.LoadCached(Of Global.melredor.Jobcard_.Jobcard)(_comeback_ofno)
        Else
            _Comeback_Of = ddx.Load(Of Global.melredor.Jobcard_.Jobcard)(_comeback_ofno)
        End If
    End Sub
    ''' <summary>
    ''' Assigns the object and its key directly; as with setBin, an equal key suppresses the event,
    ''' and a new key is converted with Convert.ToInt32.
    ''' </summary>
    Public Sub setComeback_Of(ob As Global.melredor.Jobcard_.Jobcard)
        Dim changing As Boolean
        If isloadedComeback_Of() Then
            changing = (Comeback_Of IsNot ob)
        Else : changing = True
        End If
        _Comeback_Of = ob
        If ob Is Nothing Then
            _comeback_ofno = Nothing
        ElseIf _comeback_ofno IsNot Nothing AndAlso _comeback_ofno.Equals(ob.__primarykey) Then
            changing = False
        Else
            _comeback_ofno = Convert.ToInt32(ob.__primarykey)
            changing = True
        End If
        If changing Then
            PropertyHasChanged("comeback_ofno")
        End If
    End Sub

    ''' <summary>
    ''' Id of the linked GL.Glaccount; it follows the same 0-to-Nothing mapping, existence check and
    ''' cache clearing as binno.
    ''' </summary>
    <DataMemberAttribute()>
    Public Overridable Property directbank_bankglaccno As Nullable(Of Integer)
        Get
            Return _directbank_bankglaccno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            If Value = 0 Then Value = Nothing
            Dim changing As Boolean = False
            Value = PropertyModify("directbank_bankglaccno", Value)

            If Not Value.HasValue Then
                If _directbank_bankglaccno.HasValue Then changing = True
            ElseIf Not Value.Equals(_directbank_bankglaccno) Then
                changing = True
            End If

            If changing Then
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(Value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Jobcard]", Value))
                End If
                ' Resetting the cached account makes the next Directbank_Bankglacc access fetch
                ' the account for the new id.
                _Directbank_Bankglacc = Nothing 'clear _ob
                _directbank_bankglaccno = Value
                PropertyHasChanged("directbank_bankglaccno")
            Else
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazily loaded GL account for directbank_bankglaccno, hidden from serialization so that only
    ''' the id is written.
    ''' </summary>
    <Browsable(True)>
    <IgnoreDataMember()>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Directbank_Bankglacc As Global.melredor.GL.Glaccount
        Get
            ' Returns Nothing when no account is linked; a missing cached object either triggers
            ' loadDirectbank_Bankglacc or throws, depending on __AutoLoad.
            If Not _directbank_bankglaccno.HasValue Then Return Nothing
            If _Directbank_Bankglacc Is Nothing Then ' not already loaded
                If __AutoLoad Then
                    loadDirectbank_Bankglacc()
                Else
                    Throw New Exception("Attempted to access Directbank_Bankglacc before calling loadDirectbank_Bankglacc [GLACCOUNT]")
                End If
            End If
            Return _Directbank_Bankglacc
        End Get
    End Property
    ''' <summary>
    ''' Text form of directbank_bankglaccno, or Nothing when it is unset.
    ''' </summary>
    Public ReadOnly Property directbank_bankglaccno_NiceID As String
        Get
            If Not directbank_bankglaccno.HasValue Then Return Nothing
            Return directbank_bankglaccno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Checks only the cached account object, not the id.
    ''' </summary>
    Public Function isloadedDirectbank_Bankglacc() As Boolean
        If _Directbank_Bankglacc Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Releases the cached account; the id stays, so a later access loads it again.
    ''' </summary>
    Public Sub unloadDirectbank_Bankglacc()
        If _Directbank_Bankglacc Is Nothing Then Exit Sub
        _Directbank_Bankglacc = Nothing
    End Sub
    ''' <summary>
    ''' Loads the account for directbank_bankglaccno, skipping the fetch when the cached account's
    ''' key already matches and reload is False.
    ''' </summary>
    Public Sub loadDirectbank_Bankglacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        'if reload is false, check if already loaded. if loaded exit
        If Not _directbank_bankglaccno.HasValue Then
            _Directbank_Bankglacc = Nothing
            Exit Sub
        End If

        If Not _Directbank_Bankglacc Is Nothing Then
            If Not reload Then
                If _Directbank_Bankglacc IsNot Nothing AndAlso
                    Not (_Directbank_Bankglacc.__primarykey <> _directbank_bankglaccno) Then Exit Sub
            End If
        End If
        ' Under __AutoLoad a missing context leaves the cached account unchanged and returns;
        ' without __AutoLoad it throws.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadDirectbank_Bankglacc")
            End If
        End If
        ' LoadCached is used when cached is True, and Load otherwise.
        If cached Then
            _Directbank_Bankglacc = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_directbank_bankglaccno)
        Else
            _Directbank_Bankglacc = ddx.Load(Of Global.melredor.GL.Glaccount)(_directbank_bankglaccno)
        End If
    End Sub
#End Region
#Region "Methods"
#End Region

End Class
End Namespace
