' Maps one STOCK_UNIT_PRICE row, keyed by priceno, onto a DDbase record with ten numbered markup
' and exc/inc price columns, special-price dates and amounts, unit details and an optional stockno
' link to a Stmaster row. Column setters bound decimals and cut strings, pass the value through
' PropertyModify, then store it and call PropertyHasChanged when they register a change.
' _FromDictionary, _FromSQLReader and _ToDictionary work on the backing fields directly, which
' skips that pipeline and its notifications. The Stmaster row is cached in _Stock, cleared by the
' stockno setter and filled by loadStock or setStock.
#If SILVERLIGHT Then
Imports System.IO.IsolatedStorage
#End If
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Stock


Namespace DD.Stock


''' <summary>
''' Under DataContract only members tagged DataMember are serialized, and here those are the 49
''' column properties. The NiceID strings, the table metadata and the Stock navigation are left out,
''' and Stock also carries JsonIgnore for Newtonsoft.Json.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class Stock_Unit_Price

    Inherits DDbase


    '''' PROPERTIES BEGIN ''''

    Private _priceno As Integer

    ''' <summary>
    ''' Backing fields are assigned directly by _FromDictionary and _FromSQLReader, so after a load
    ''' they may hold values the setters would have clamped or truncated. The 255-character limit on
    ''' _inc_or_exc applies only to assignments made through inc_or_exc.
    ''' </summary>
    Private _inc_or_exc As String

    ''' <summary>
    ''' The ten markup fields share one range. Their setters clamp to MinValuePrecisionScale(10, 4)
    ''' and MaxValuePrecisionScale(10, 4), while _FromSQLReader applies only the upper bound.
    ''' </summary>
    Private _markup1 As Decimal

    Private _markup10 As Decimal

    Private _markup2 As Decimal

    Private _markup3 As Decimal

    Private _markup4 As Decimal

    Private _markup5 As Decimal

    Private _markup6 As Decimal

    Private _markup7 As Decimal

    Private _markup8 As Decimal

    Private _markup9 As Decimal

    ''' <summary>
    ''' Each numbered price has an _exc and an _inc field, and all twenty use the (12, 2) bounds. No
    ''' code here derives one from the other or from a markup, so each is set and stored on its own.
    ''' </summary>
    Private _pr10_exc As Decimal

    Private _pr10_inc As Decimal

    Private _pr1_exc As Decimal

    Private _pr1_inc As Decimal

    Private _pr2_exc As Decimal

    Private _pr2_inc As Decimal

    Private _pr3_exc As Decimal

    Private _pr3_inc As Decimal

    Private _pr4_exc As Decimal

    Private _pr4_inc As Decimal

    Private _pr5_exc As Decimal

    Private _pr5_inc As Decimal

    Private _pr6_exc As Decimal

    Private _pr6_inc As Decimal

    Private _pr7_exc As Decimal

    Private _pr7_inc As Decimal

    Private _pr8_exc As Decimal

    Private _pr8_inc As Decimal

    Private _pr9_exc As Decimal

    Private _pr9_inc As Decimal

    ''' <summary>
    ''' _pricetype is free text capped at 255 characters by its setter; no list of allowed values is
    ''' checked in this class.
    ''' </summary>
    Private _pricetype As String

    ''' <summary>
    ''' Nullable(Of Date) lets an unset date be stored as no value instead of a default Date. Both
    ''' readers map DBNull to that empty state, and _ToDictionary exports it as Nothing.
    ''' </summary>
    Private _special_begin As Nullable(Of Date)

    Private _special_end As Nullable(Of Date)

    ''' <summary>
    ''' _special_exc and _special_inc take the same (12, 2) bounds as the numbered prices.
    ''' </summary>
    Private _special_exc As Decimal

    Private _special_inc As Decimal

    ''' <summary>
    ''' Foreign key to a Stmaster row. The stockno setter stores 0 as no value, but _FromDictionary
    ''' and _FromSQLReader store whatever integer they receive, including 0.
    ''' </summary>
    Private _stockno As Nullable(Of Integer)

    ''' <summary>
    ''' Cache for the Stmaster row that _stockno points to, filled by loadStock or setStock. The
    ''' stockno setter clears it, while _FromDictionary and _FromSQLReader change _stockno without
    ''' clearing it.
    ''' </summary>
    Private _Stock As Global.melredor.Stock.Stmaster = Nothing

    ''' <summary>
    ''' _unit_name is limited to 10 characters by its setter, which cuts longer input instead of
    ''' rejecting it.
    ''' </summary>
    Private _unit_name As String

    ''' <summary>
    ''' _unit_quantity and _purorder_rounding use the (18, 6) bounds in both their setters and
    ''' _FromSQLReader.
    ''' </summary>
    Private _unit_quantity As Decimal

    ''' <summary>
    ''' _is_stockholding, _visible_sales and _special_while_stocklasts are plain Booleans. Their
    ''' setters do no bounds checks, and a DBNull from either reader becomes False because Nothing
    ''' assigned to a Boolean gives its default.
    ''' </summary>
    Private _is_stockholding As Boolean

    Private _purorder_rounding As Decimal

    Private _visible_sales As Boolean

    ''' <summary>
    ''' Only an included variant of the surcharge is stored. It has the (12, 2) bounds and no link
    ''' to the numbered prices in this class.
    ''' </summary>
    Private _fixed_surcharge_incl As Decimal

    Private _special_while_stocklasts As Boolean

    ''' <summary>
    ''' _special_restriction is capped at 3 characters by its setter.
    ''' </summary>
    Private _special_restriction As String

    ''' <summary>
    ''' The second special window has its own begin and end dates and a percentage instead of
    ''' exc/inc amounts. As with the first window, the dates are stored as given, and no setter
    ''' compares begin with end.
    ''' </summary>
    Private _special_l2_begin As Nullable(Of Date)

    Private _special_l2_end As Nullable(Of Date)

    ''' <summary>
    ''' _special_l2_discount_perc has the (5, 2) bounds, the narrowest of any decimal field here.
    ''' </summary>
    Private _special_l2_discount_perc As Decimal

    ''' <summary>
    ''' __table, __primarykey and __pkcolname override DDbase members to name the table, expose the
    ''' key value and name the key column. IgnoreDataMember keeps them out of serialized data.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_UNIT_PRICE"
        End Get
    End Property

    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            ' The key is read through the priceno property rather than the field, so an override
            ' of priceno in a derived class is honoured.
            Return priceno
        End Get
        Set(value As Object)
            ' value arrives as Object and is converted to Integer at run time before the priceno
            ' setter runs. A String such as "12" becomes 12, while one that is not numeric throws
            ' and leaves priceno unchanged.
            priceno = value
        End Set
    End Property

    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' The same 'priceno' spelling is used by _Fields, _FromDictionary, _ToDictionary and
            ' the colidx lookup in _FromSQLReader.
            Return "priceno"
        End Get
    End Property

    Public ReadOnly Property priceno_NiceID As String
        Get
            ' priceno is an Integer, so this never returns Nothing; a record whose key was never
            ' set gives "0".
            Return priceno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' The key setter has no range check. Every Integer is accepted, and only PropertyModify can
    ''' alter it before the comparison.
    ''' </summary>
    <DataMember()> Public Overridable Property priceno() As Integer
        Get
            Return _priceno
        End Get
        Set(ByVal value As Integer)
            Dim hasChanged As Boolean = False
            ' PropertyModify runs before the comparison, so its return value is what gets compared
            ' and stored. If it hands back the current value, the assignment becomes a no-op with
            ' no notification.
            value = PropertyModify("priceno", value)



            ' hasChanged is set only by this comparison, so assigning the stored key again raises
            ' nothing.
            If _priceno <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                ' The field is updated before PropertyHasChanged is called, so anything reacting
                ' to the notification reads the new value.
                _priceno = value
                PropertyHasChanged("priceno")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property inc_or_exc() As String
        Get
            Return _inc_or_exc
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Truncation to 255 characters happens before PropertyModify and sets hasChanged by
            ' itself. Suppose the field already holds the first 255 characters of a 300-character
            ' string and that string is assigned again: the cut value equals the stored one, yet
            ' PropertyHasChanged still fires.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If

            ' Nothing skips the length check and reaches PropertyModify as Nothing.
            value = PropertyModify("inc_or_exc", value)

            ' Nothing is handled before Equals because Equals cannot be called on a Nothing
            ' reference. Nothing over Nothing is no change, while Nothing over text clears it and
            ' notifies.
            If value Is Nothing Then
                If _inc_or_exc IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_inc_or_exc) Then
                hasChanged = True
            End If

            If hasChanged Then
                _inc_or_exc = value
                PropertyHasChanged("inc_or_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' All ten markup setters follow this shape: clamp to the (10, 4) bounds unless the context is
    ''' loading, pass through PropertyModify, then store and notify only on a registered change.
    ''' </summary>
    <DataMember()> Public Overridable Property markup1() As Decimal
        Get
            Return _markup1
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Clamping is skipped while _ddx._loading is True, so a value assigned during loading
            ' is kept as it arrives even when it exceeds MaxValuePrecisionScale(10, 4). With no
            ' context attached, the clamp always applies.
            If value > MaxValuePrecisionScale(10, 4) Then
                ' OrElse short-circuits, so _ddx._loading is only read when _ddx is not Nothing.
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            ' The comparisons are strict, so a value equal to either bound passes unchanged; only
            ' values outside the range are moved onto the bound.
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            ' Clamping comes before PropertyModify and nothing re-checks afterwards, so a value
            ' returned by the hook is stored even if it lies outside the bounds.
            value = PropertyModify("markup1", value)


            ' Decimal comparison ignores trailing zeros. With 1.5 stored, assigning 1.50 is no
            ' change, no notification fires and the field keeps 1.5.
            If _markup1 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup1 = value
                PropertyHasChanged("markup1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each numbered markup, markup10 included, is an independent column: setting one never touches
    ''' another markup or any price.
    ''' </summary>
    <DataMember()> Public Overridable Property markup10() As Decimal
        Get
            Return _markup10
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            ' The property name is passed as a string literal to both PropertyModify and
            ' PropertyHasChanged. Renaming the property without changing these literals would
            ' report the change under the old name.
            value = PropertyModify("markup10", value)


            If _markup10 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup10 = value
                PropertyHasChanged("markup10")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup2() As Decimal
        Get
            Return _markup2
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Example with no context attached: a value above MaxValuePrecisionScale(10, 4) is
            ' stored as exactly that bound, and PropertyHasChanged fires only if markup2 was not
            ' already at the bound.
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            value = PropertyModify("markup2", value)


            If _markup2 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup2 = value
                PropertyHasChanged("markup2")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup3() As Decimal
        Get
            Return _markup3
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' markup3 follows the same rule. During loading an out-of-range value is stored
            ' unclamped, and only later assignments outside loading are pulled back into range.
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            value = PropertyModify("markup3", value)


            If _markup3 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup3 = value
                PropertyHasChanged("markup3")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup4() As Decimal
        Get
            Return _markup4
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' For numeric columns, clamping alone never forces a notification, unlike truncation
            ' in the string setters. If markup4 already holds the upper bound, assigning anything
            ' larger is clamped to it, compares equal and raises nothing.
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            value = PropertyModify("markup4", value)


            If _markup4 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup4 = value
                PropertyHasChanged("markup4")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup5() As Decimal
        Get
            Return _markup5
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Input precision is not reduced. A markup such as 1.23456 is compared and stored with
            ' all its decimals, since this setter does no rounding.
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            value = PropertyModify("markup5", value)


            If _markup5 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup5 = value
                PropertyHasChanged("markup5")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup6() As Decimal
        Get
            Return _markup6
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            ' A PropertyModify override can veto an edit to markup6 by returning the value already
            ' stored.
            value = PropertyModify("markup6", value)


            If _markup6 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup6 = value
                PropertyHasChanged("markup6")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup7() As Decimal
        Get
            Return _markup7
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            ' Outside loading, a value below MinValuePrecisionScale(10, 4) is raised to that
            ' bound, and the bound itself is what gets passed on, compared and stored.
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            value = PropertyModify("markup7", value)


            If _markup7 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup7 = value
                PropertyHasChanged("markup7")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup8() As Decimal
        Get
            Return _markup8
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            ' PropertyModify receives the clamp result for markup8, not the caller's original
            ' value.
            value = PropertyModify("markup8", value)


            If _markup8 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup8 = value
                PropertyHasChanged("markup8")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property markup9() As Decimal
        Get
            Return _markup9
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(10, 4)
                End If
            End If
            If value < MinValuePrecisionScale(10, 4) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(10, 4)
                End If
            End If

            value = PropertyModify("markup9", value)


            ' <> on Decimal is exact, so 0.0001 differs from 0 and does notify.
            If _markup9 <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _markup9 = value
                PropertyHasChanged("markup9")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price setters use the (12, 2) bounds rather than the markups' (10, 4). Otherwise they run
    ''' the same clamp, PropertyModify, compare and notify steps.
    ''' </summary>
    <DataMember()> Public Overridable Property pr10_exc() As Decimal
        Get
            Return _pr10_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' No rounding happens here: 9.999 is compared and stored as 9.999, even though the
            ' second bound argument is 2.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr10_exc", value)


            If _pr10_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr10_exc = value
                PropertyHasChanged("pr10_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting pr10_inc does not recompute pr10_exc or any markup; keeping the pair in step is up
    ''' to callers.
    ''' </summary>
    <DataMember()> Public Overridable Property pr10_inc() As Decimal
        Get
            Return _pr10_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr10_inc", value)


            If _pr10_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr10_inc = value
                PropertyHasChanged("pr10_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr1_exc() As Decimal
        Get
            Return _pr1_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Only the bounds limit a price and there is no separate sign check, so any value from
            ' MinValuePrecisionScale(12, 2) upward is accepted.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr1_exc", value)


            If _pr1_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr1_exc = value
                PropertyHasChanged("pr1_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr1_inc() As Decimal
        Get
            Return _pr1_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' pr1_inc is clamped independently of pr1_exc; clamping one never adjusts the other.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr1_inc", value)


            If _pr1_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr1_inc = value
                PropertyHasChanged("pr1_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr2_exc() As Decimal
        Get
            Return _pr2_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            ' While _ddx._loading is True, pr2_exc accepts values above MaxValuePrecisionScale(12,
            ' 2). _FromSQLReader, which bypasses this setter, caps such values with Math.Min
            ' instead.
            value = PropertyModify("pr2_exc", value)


            If _pr2_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr2_exc = value
                PropertyHasChanged("pr2_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr2_inc() As Decimal
        Get
            Return _pr2_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr2_inc", value)


            If _pr2_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr2_inc = value
                PropertyHasChanged("pr2_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr3_exc() As Decimal
        Get
            Return _pr3_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr3_exc", value)


            If _pr3_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr3_exc = value
                PropertyHasChanged("pr3_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr3_inc() As Decimal
        Get
            Return _pr3_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr3_inc", value)


            If _pr3_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr3_inc = value
                PropertyHasChanged("pr3_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr4_exc() As Decimal
        Get
            Return _pr4_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr4_exc", value)


            ' An unchanged price raises nothing, so assigning the same amount repeatedly is a
            ' no-op.
            If _pr4_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr4_exc = value
                PropertyHasChanged("pr4_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr4_inc() As Decimal
        Get
            Return _pr4_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr4_inc", value)


            If _pr4_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr4_inc = value
                PropertyHasChanged("pr4_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr5_exc() As Decimal
        Get
            Return _pr5_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr5_exc", value)


            If _pr5_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr5_exc = value
                PropertyHasChanged("pr5_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr5_inc() As Decimal
        Get
            Return _pr5_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr5_inc", value)


            If _pr5_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr5_inc = value
                PropertyHasChanged("pr5_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr6_exc() As Decimal
        Get
            Return _pr6_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr6_exc", value)


            If _pr6_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr6_exc = value
                PropertyHasChanged("pr6_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr6_inc() As Decimal
        Get
            Return _pr6_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr6_inc", value)


            If _pr6_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr6_inc = value
                PropertyHasChanged("pr6_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr7_exc() As Decimal
        Get
            Return _pr7_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr7_exc", value)


            If _pr7_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr7_exc = value
                PropertyHasChanged("pr7_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr7_inc() As Decimal
        Get
            Return _pr7_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr7_inc", value)


            If _pr7_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr7_inc = value
                PropertyHasChanged("pr7_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr8_exc() As Decimal
        Get
            Return _pr8_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr8_exc", value)


            If _pr8_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr8_exc = value
                PropertyHasChanged("pr8_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr8_inc() As Decimal
        Get
            Return _pr8_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr8_inc", value)


            If _pr8_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr8_inc = value
                PropertyHasChanged("pr8_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr9_exc() As Decimal
        Get
            Return _pr9_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr9_exc", value)


            If _pr9_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr9_exc = value
                PropertyHasChanged("pr9_exc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property pr9_inc() As Decimal
        Get
            Return _pr9_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("pr9_inc", value)


            If _pr9_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _pr9_inc = value
                PropertyHasChanged("pr9_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' pricetype uses the same 255-character cut and ordinal compare as inc_or_exc.
    ''' </summary>
    <DataMember()> Public Overridable Property pricetype() As String
        Get
            Return _pricetype
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Substring counts UTF-16 code units, so the cut can fall between the two halves of a
            ' surrogate pair.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If

            value = PropertyModify("pricetype", value)

            If value Is Nothing Then
                If _pricetype IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_pricetype) Then
                hasChanged = True
            End If

            If hasChanged Then
                _pricetype = value
                PropertyHasChanged("pricetype")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property special_begin() As Nullable(Of Date)
        Get
            Return _special_begin
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            ' Dates have no bounds check; PropertyModify is the only step before the comparison.
            value = PropertyModify("special_begin", value)

            ' No value over no value is no change, while no value over a date clears the date and
            ' notifies.
            If Not value.HasValue Then
                If _special_begin.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_special_begin) Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_begin = value
                PropertyHasChanged("special_begin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' special_end is stored independently of special_begin, so an end earlier than the begin is
    ''' accepted.
    ''' </summary>
    <DataMember()> Public Overridable Property special_end() As Nullable(Of Date)
        Get
            Return _special_end
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            value = PropertyModify("special_end", value)

            If Not value.HasValue Then
                If _special_end.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_special_end) Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_end = value
                PropertyHasChanged("special_end")
            End If
        End Set
    End Property

    ''' <summary>
    ''' special_exc shares the (12, 2) price bounds and the loading exemption of the numbered
    ''' prices.
    ''' </summary>
    <DataMember()> Public Overridable Property special_exc() As Decimal
        Get
            Return _special_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("special_exc", value)


            If _special_exc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_exc = value
                PropertyHasChanged("special_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' special_inc is clamped on its own, and setting it leaves special_exc untouched.
    ''' </summary>
    <DataMember()> Public Overridable Property special_inc() As Decimal
        Get
            Return _special_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("special_inc", value)


            If _special_inc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_inc = value
                PropertyHasChanged("special_inc")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property stockno() As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            ' Zero means no stock here, so 0 becomes Nothing. When value is already Nothing, value
            ' = 0 evaluates to Nothing, which If treats as False, so Nothing passes through
            ' untouched.
            If value = 0 Then
                value = Nothing
            End If

            ' PropertyModify runs after the zero mapping, so it never receives 0 from a caller.
            ' Whatever it returns, 0 included, is compared and stored as given.
            value = PropertyModify("stockno", value)


            If Not value.HasValue Then
                If _stockno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_stockno) Then
                hasChanged = True
            End If

            If hasChanged Then
                ' The existence query runs only when a context is attached, the new key has a
                ' value, the context is not loading and __checkForeignExists is set. Not binds
                ' tighter than And, so this reads (Not _ddx._loading) And __checkForeignExists.
                ' Clearing the key never queries.
                If (Not _ddx Is Nothing) AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
                        ' Throwing leaves _stockno and _Stock untouched and raises no
                        ' notification. For example, setting 42 when no Stmaster 42 exists throws
                        ' with the message "STMASTER #42 Does Not Exist In Database
                        ' [Stock_Unit_Price]".
                        Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Unit_Price]", value))
                    End If
                End If
                ' The cached row is dropped before the key is stored. The next Stock access then
                ' loads the row for the new key, or throws when auto-load is off, instead of
                ' returning the old row.
                _Stock = Nothing
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Navigation to the Stmaster row for stockno, loaded lazily. JsonIgnore and IgnoreDataMember
    ''' keep it out of serialized output, so only the key travels.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
        Get
            ' With no key the getter returns Nothing without consulting the context, even if
            ' _Stock still holds an object.
            If Not _stockno.HasValue Then
                Return Nothing
            End If
            If _Stock Is Nothing Then
                ' With __AutoLoad on, the row is loaded on first access. If no context is
                ' attached, loadStock returns quietly and this getter returns Nothing even though
                ' stockno has a value.
                If __AutoLoad Then
                    loadStock()
                Else
                    ' With auto-load off, callers must call loadStock or setStock before reading
                    ' Stock, or this exception is thrown.
                    Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                End If
            End If
            Return _Stock
        End Get
    End Property

    Public ReadOnly Property stockno_NiceID As String
        Get
            ' Returns Nothing when stockno has no value; otherwise it returns the key as text, so
            ' 17 gives "17".
            If Not stockno.HasValue Then
                Return Nothing
            Else
                Return stockno.ToString()
            End If
        End Get
    End Property

    Public Function isloadedStock() As Boolean
        ' Reports only whether an object is cached; it does not compare that object's key with
        ' _stockno.
        If _Stock Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadStock()
        ' Clears the cache without touching _stockno or raising a notification. The next Stock
        ' access reloads or throws, depending on __AutoLoad.
        _Stock = Nothing
    End Sub

    ''' <summary>
    ''' Fills _Stock for the current _stockno. It loads when nothing is cached, when reload is True,
    ''' or when the cached row's key differs from _stockno; otherwise the cached row stays. The
    ''' cached flag chooses ctx.LoadCached over ctx.Load.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            ' With auto-load on, a missing context is not an error: the method returns and leaves
            ' _Stock as it was. Without auto-load it throws, since an explicit load cannot proceed
            ' without a context.
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStock")
        End If
        ' A cleared key also clears the cache, so isloadedStock reports False afterwards.
        If Not _stockno.HasValue Then
            _Stock = Nothing
            Exit Sub
        End If
        ' __primarykey is an Object compared with the Nullable Integer at run time. A cached row 5
        ' with _stockno 7 triggers a load, while 5 with 5 keeps the cached object unless reload is
        ' True.
        If (_Stock Is Nothing OrElse reload OrElse (Not _Stock.__primarykey = _stockno)) Then
            If cached Then
                _Stock = ctx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
            Else
                ' Whatever ctx.Load or ctx.LoadCached returns is stored in _Stock as is.
                _Stock = ctx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attaches a Stmaster object and syncs _stockno from its key without going through the stockno
    ''' setter, so no zero mapping, PropertyModify or existence check runs. The single notification
    ''' is raised under 'stockno'.
    ''' </summary>
    Public Sub setStock(ob As Global.melredor.Stock.Stmaster)
        Dim haschanged As Boolean
        ' When an object is cached, a different object reference counts as a change; when nothing
        ' is cached, any call starts as a change. Stock here returns the cached object if _stockno
        ' has a value, and Nothing if it does not.
        If isloadedStock() Then
            If Stock IsNot ob Then haschanged = True Else haschanged = False
        Else
            haschanged = True
        End If
        ' The cache is replaced before the key is worked out, so a key conversion that throws
        ' below still leaves ob cached.
        _Stock = ob
        ' Passing Nothing clears the key and keeps the earlier haschanged result. Clearing with an
        ' empty cache therefore notifies even if _stockno was already empty.
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            ' A matching key cancels the change even when ob is a different object. With _stockno
            ' 5 and an object whose key is 5, ob is cached and nothing is raised.
            If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
                haschanged = False
            Else
                ' Convert.ToInt32 turns the Object key into an Integer. With _stockno 5 and an
                ' object keyed 9, _stockno becomes 9 and 'stockno' is reported.
                _stockno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("stockno")
    End Sub

    <DataMember()> Public Overridable Property unit_name() As String
        Get
            Return _unit_name
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' A 12-character input such as "CARTON-OF-12" is cut to "CARTON-OF-". Because
            ' hasChanged is already True, the setter notifies even if that equals the stored name.
            If value IsNot Nothing AndAlso value.Length > 10 Then
                value = value.Substring(0, 10)
                hasChanged = True
            End If

            value = PropertyModify("unit_name", value)

            If value Is Nothing Then
                If _unit_name IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_unit_name) Then
                hasChanged = True
            End If

            If hasChanged Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property unit_quantity() As Decimal
        Get
            Return _unit_quantity
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' unit_quantity takes the (18, 6) bounds and no rounding is applied, so only the
            ' bounds checks and PropertyModify can alter the input.
            If value > MaxValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(18, 6)
                End If
            End If
            If value < MinValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(18, 6)
                End If
            End If

            value = PropertyModify("unit_quantity", value)


            If _unit_quantity <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _unit_quantity = value
                PropertyHasChanged("unit_quantity")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property is_stockholding() As Boolean
        Get
            Return _is_stockholding
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' Booleans have no bounds, so PropertyModify and the equality test alone decide
            ' whether is_stockholding changes.
            value = PropertyModify("is_stockholding", value)


            If _is_stockholding <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _is_stockholding = value
                PropertyHasChanged("is_stockholding")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property purorder_rounding() As Decimal
        Get
            Return _purorder_rounding
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' purorder_rounding accepts zero and negative values as long as they lie within the
            ' (18, 6) bounds; nothing in this class uses it in a calculation.
            If value > MaxValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(18, 6)
                End If
            End If
            If value < MinValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(18, 6)
                End If
            End If

            value = PropertyModify("purorder_rounding", value)


            If _purorder_rounding <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _purorder_rounding = value
                PropertyHasChanged("purorder_rounding")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property visible_sales() As Boolean
        Get
            Return _visible_sales
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            value = PropertyModify("visible_sales", value)


            If _visible_sales <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _visible_sales = value
                PropertyHasChanged("visible_sales")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property fixed_surcharge_incl() As Decimal
        Get
            Return _fixed_surcharge_incl
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' fixed_surcharge_incl is clamped like the prices but is never combined with them in
            ' this class.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            value = PropertyModify("fixed_surcharge_incl", value)


            If _fixed_surcharge_incl <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _fixed_surcharge_incl = value
                PropertyHasChanged("fixed_surcharge_incl")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property special_while_stocklasts() As Boolean
        Get
            Return _special_while_stocklasts
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            value = PropertyModify("special_while_stocklasts", value)


            If _special_while_stocklasts <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_while_stocklasts = value
                PropertyHasChanged("special_while_stocklasts")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property special_restriction() As String
        Get
            Return _special_restriction
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' The cap is 3 characters, so "ABCD" is stored as "ABC". The setter notifies even when
            ' "ABC" was already stored.
            If value IsNot Nothing AndAlso value.Length > 3 Then
                value = value.Substring(0, 3)
                hasChanged = True
            End If

            value = PropertyModify("special_restriction", value)

            If value Is Nothing Then
                If _special_restriction IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_special_restriction) Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_restriction = value
                PropertyHasChanged("special_restriction")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property special_l2_begin() As Nullable(Of Date)
        Get
            Return _special_l2_begin
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            ' The second window's begin date follows the same no-value handling and tick
            ' comparison as special_begin.
            value = PropertyModify("special_l2_begin", value)

            If Not value.HasValue Then
                If _special_l2_begin.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_special_l2_begin) Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_l2_begin = value
                PropertyHasChanged("special_l2_begin")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property special_l2_end() As Nullable(Of Date)
        Get
            Return _special_l2_end
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            value = PropertyModify("special_l2_end", value)

            If Not value.HasValue Then
                If _special_l2_end.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_special_l2_end) Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_l2_end = value
                PropertyHasChanged("special_l2_end")
            End If
        End Set
    End Property

    <DataMember()> Public Overridable Property special_l2_discount_perc() As Decimal
        Get
            Return _special_l2_discount_perc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' The (5, 2) bounds clamp the percentage outside loading; no code here turns it into
            ' an amount or applies it to a price.
            If value > MaxValuePrecisionScale(5, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MaxValuePrecisionScale(5, 2)
                End If
            End If
            If value < MinValuePrecisionScale(5, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then
                    value = MinValuePrecisionScale(5, 2)
                End If
            End If

            value = PropertyModify("special_l2_discount_perc", value)


            If _special_l2_discount_perc <> value Then
                hasChanged = True
            End If

            If hasChanged Then
                _special_l2_discount_perc = value
                PropertyHasChanged("special_l2_discount_perc")
            End If
        End Set
    End Property


    '##################################################################################################


    '''' PROPERTIES END'''

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Builds a new name-to-type map on every call, so each _SanitizeDictionary call repeats
        ' all of these Add calls. The capacity argument is only an initial size.
        Dim _columns As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(49)

        ' Keys are the column names used by the dictionary and reader methods. Add throws on a
        ' duplicate, so each name may appear only once.
        _columns.Add("priceno", GetType(Integer))
        _columns.Add("inc_or_exc", GetType(String))
        _columns.Add("markup1", GetType(Decimal))
        _columns.Add("markup10", GetType(Decimal))
        _columns.Add("markup2", GetType(Decimal))
        _columns.Add("markup3", GetType(Decimal))
        _columns.Add("markup4", GetType(Decimal))
        _columns.Add("markup5", GetType(Decimal))
        _columns.Add("markup6", GetType(Decimal))
        _columns.Add("markup7", GetType(Decimal))
        _columns.Add("markup8", GetType(Decimal))
        _columns.Add("markup9", GetType(Decimal))
        _columns.Add("pr10_exc", GetType(Decimal))
        _columns.Add("pr10_inc", GetType(Decimal))
        _columns.Add("pr1_exc", GetType(Decimal))
        _columns.Add("pr1_inc", GetType(Decimal))
        _columns.Add("pr2_exc", GetType(Decimal))
        _columns.Add("pr2_inc", GetType(Decimal))
        _columns.Add("pr3_exc", GetType(Decimal))
        _columns.Add("pr3_inc", GetType(Decimal))
        _columns.Add("pr4_exc", GetType(Decimal))
        _columns.Add("pr4_inc", GetType(Decimal))
        _columns.Add("pr5_exc", GetType(Decimal))
        _columns.Add("pr5_inc", GetType(Decimal))
        _columns.Add("pr6_exc", GetType(Decimal))
        _columns.Add("pr6_inc", GetType(Decimal))
        _columns.Add("pr7_exc", GetType(Decimal))
        _columns.Add("pr7_inc", GetType(Decimal))
        _columns.Add("pr8_exc", GetType(Decimal))
        _columns.Add("pr8_inc", GetType(Decimal))
        _columns.Add("pr9_exc", GetType(Decimal))
        _columns.Add("pr9_inc", GetType(Decimal))
        _columns.Add("pricetype", GetType(String))
        ' Columns whose properties are Nullable are registered with the Nullable type, so the
        ' special dates and stockno appear as Nullable(Of Date) and Nullable(Of Integer).
        _columns.Add("special_begin", GetType(Nullable(Of Date)))
        _columns.Add("special_end", GetType(Nullable(Of Date)))
        _columns.Add("special_exc", GetType(Decimal))
        _columns.Add("special_inc", GetType(Decimal))
        _columns.Add("stockno", GetType(Nullable(Of Integer)))
        ' 'Stock' is listed with the key's type, Nullable(Of Integer), beside stockno.
        ' _FromDictionary reads no 'Stock' entry, so a value under that name has no effect there.
        _columns.Add("Stock", GetType(Nullable(Of Integer)))
        _columns.Add("unit_name", GetType(String))
        _columns.Add("unit_quantity", GetType(Decimal))
        _columns.Add("is_stockholding", GetType(Boolean))
        _columns.Add("purorder_rounding", GetType(Decimal))
        _columns.Add("visible_sales", GetType(Boolean))
        _columns.Add("fixed_surcharge_incl", GetType(Decimal))
        _columns.Add("special_while_stocklasts", GetType(Boolean))
        _columns.Add("special_restriction", GetType(String))
        _columns.Add("special_l2_begin", GetType(Nullable(Of Date)))
        _columns.Add("special_l2_end", GetType(Nullable(Of Date)))
        _columns.Add("special_l2_discount_perc", GetType(Decimal))

        Return _columns
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Passes the _Fields map and dict to DDbase.SanitizeDictionary and returns its result;
        ' _FromDictionary uses this when called with sanitize True.
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Copies dictionary values straight into the backing fields, so no clamping, truncation, zero
    ''' mapping, PropertyModify, notification or foreign-key check takes place, and _Stock stays
    ''' cached. Missing keys leave their field as it was, so a partial dictionary updates only the
    ''' columns it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)


        ' Sanitizing replaces dict before any field is read, so all lookups below see the
        ' sanitized dictionary.
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim lobj As Object = Nothing


        ' TryGetValue returns False for an absent key, and that field is then skipped; lobj is
        ' reused for every column.
        If dict.TryGetValue("priceno", lobj) Then
            If lobj Is DBNull.Value Then
                ' DBNull maps to Nothing, which for a value-type field is its default, so priceno
                ' becomes 0.
                _priceno = Nothing
            Else
                ' The Object is converted to the field type at run time. A value that cannot be
                ' converted, such as a non-numeric string for priceno, throws, and the fields
                ' assigned before it stay changed.
                _priceno = lobj
            End If
        End If

        If dict.TryGetValue("inc_or_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _inc_or_exc = Nothing
            Else
                ' A non-string value is converted to its text form, so the Integer 5 becomes "5";
                ' strings longer than 255 characters are kept in full.
                _inc_or_exc = lobj
            End If
        End If

        ' DBNull gives 0 for a markup, and values outside the (10, 4) bounds are stored as they
        ' are because the setter is not used.
        If dict.TryGetValue("markup1", lobj) Then
            If lobj Is DBNull.Value Then
                _markup1 = Nothing
            Else
                _markup1 = lobj
            End If
        End If

        If dict.TryGetValue("markup10", lobj) Then
            If lobj Is DBNull.Value Then
                _markup10 = Nothing
            Else
                _markup10 = lobj
            End If
        End If

        If dict.TryGetValue("markup2", lobj) Then
            If lobj Is DBNull.Value Then
                _markup2 = Nothing
            Else
                _markup2 = lobj
            End If
        End If

        If dict.TryGetValue("markup3", lobj) Then
            If lobj Is DBNull.Value Then
                _markup3 = Nothing
            Else
                _markup3 = lobj
            End If
        End If

        If dict.TryGetValue("markup4", lobj) Then
            If lobj Is DBNull.Value Then
                _markup4 = Nothing
            Else
                _markup4 = lobj
            End If
        End If

        If dict.TryGetValue("markup5", lobj) Then
            If lobj Is DBNull.Value Then
                _markup5 = Nothing
            Else
                _markup5 = lobj
            End If
        End If

        If dict.TryGetValue("markup6", lobj) Then
            If lobj Is DBNull.Value Then
                _markup6 = Nothing
            Else
                _markup6 = lobj
            End If
        End If

        If dict.TryGetValue("markup7", lobj) Then
            If lobj Is DBNull.Value Then
                _markup7 = Nothing
            Else
                _markup7 = lobj
            End If
        End If

        If dict.TryGetValue("markup8", lobj) Then
            If lobj Is DBNull.Value Then
                _markup8 = Nothing
            Else
                _markup8 = lobj
            End If
        End If

        If dict.TryGetValue("markup9", lobj) Then
            If lobj Is DBNull.Value Then
                _markup9 = Nothing
            Else
                _markup9 = lobj
            End If
        End If

        ' Price values are stored unbounded on this path; only _FromSQLReader and the setters
        ' apply bounds.
        If dict.TryGetValue("pr10_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr10_exc = Nothing
            Else
                _pr10_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr10_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr10_inc = Nothing
            Else
                _pr10_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr1_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr1_exc = Nothing
            Else
                _pr1_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr1_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr1_inc = Nothing
            Else
                _pr1_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr2_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr2_exc = Nothing
            Else
                _pr2_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr2_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr2_inc = Nothing
            Else
                _pr2_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr3_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr3_exc = Nothing
            Else
                _pr3_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr3_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr3_inc = Nothing
            Else
                _pr3_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr4_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr4_exc = Nothing
            Else
                _pr4_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr4_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr4_inc = Nothing
            Else
                _pr4_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr5_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr5_exc = Nothing
            Else
                _pr5_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr5_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr5_inc = Nothing
            Else
                _pr5_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr6_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr6_exc = Nothing
            Else
                _pr6_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr6_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr6_inc = Nothing
            Else
                _pr6_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr7_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr7_exc = Nothing
            Else
                _pr7_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr7_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr7_inc = Nothing
            Else
                _pr7_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr8_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr8_exc = Nothing
            Else
                _pr8_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr8_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr8_inc = Nothing
            Else
                _pr8_inc = lobj
            End If
        End If

        If dict.TryGetValue("pr9_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr9_exc = Nothing
            Else
                _pr9_exc = lobj
            End If
        End If

        If dict.TryGetValue("pr9_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _pr9_inc = Nothing
            Else
                _pr9_inc = lobj
            End If
        End If

        If dict.TryGetValue("pricetype", lobj) Then
            If lobj Is DBNull.Value Then
                _pricetype = Nothing
            Else
                _pricetype = lobj
            End If
        End If

        ' DBNull leaves the Nullable date empty, and a Date value is stored as given.
        If dict.TryGetValue("special_begin", lobj) Then
            If lobj Is DBNull.Value Then
                _special_begin = Nothing
            Else
                _special_begin = lobj
            End If
        End If

        If dict.TryGetValue("special_end", lobj) Then
            If lobj Is DBNull.Value Then
                _special_end = Nothing
            Else
                _special_end = lobj
            End If
        End If

        If dict.TryGetValue("special_exc", lobj) Then
            If lobj Is DBNull.Value Then
                _special_exc = Nothing
            Else
                _special_exc = lobj
            End If
        End If

        If dict.TryGetValue("special_inc", lobj) Then
            If lobj Is DBNull.Value Then
                _special_inc = Nothing
            Else
                _special_inc = lobj
            End If
        End If

        ' Assigning here does not clear _Stock. When the new key has a value, Stock keeps
        ' returning the Stmaster cached for the old key until unloadStock runs or a loadStock call
        ' sees the key mismatch. A 0 is stored as 0.
        If dict.TryGetValue("stockno", lobj) Then
            If lobj Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = lobj
            End If
        End If

        ' Strings longer than 10 characters are kept in full here.
        If dict.TryGetValue("unit_name", lobj) Then
            If lobj Is DBNull.Value Then
                _unit_name = Nothing
            Else
                _unit_name = lobj
            End If
        End If

        If dict.TryGetValue("unit_quantity", lobj) Then
            If lobj Is DBNull.Value Then
                _unit_quantity = Nothing
            Else
                _unit_quantity = lobj
            End If
        End If

        ' DBNull gives False, and a non-Boolean value is converted at run time.
        If dict.TryGetValue("is_stockholding", lobj) Then
            If lobj Is DBNull.Value Then
                _is_stockholding = Nothing
            Else
                _is_stockholding = lobj
            End If
        End If

        If dict.TryGetValue("purorder_rounding", lobj) Then
            If lobj Is DBNull.Value Then
                _purorder_rounding = Nothing
            Else
                _purorder_rounding = lobj
            End If
        End If

        If dict.TryGetValue("visible_sales", lobj) Then
            If lobj Is DBNull.Value Then
                _visible_sales = Nothing
            Else
                _visible_sales = lobj
            End If
        End If

        If dict.TryGetValue("fixed_surcharge_incl", lobj) Then
            If lobj Is DBNull.Value Then
                _fixed_surcharge_incl = Nothing
            Else
                _fixed_surcharge_incl = lobj
            End If
        End If

        If dict.TryGetValue("special_while_stocklasts", lobj) Then
            If lobj Is DBNull.Value Then
                _special_while_stocklasts = Nothing
            Else
                _special_while_stocklasts = lobj
            End If
        End If

        ' No 3-character cut is applied on this path.
        If dict.TryGetValue("special_restriction", lobj) Then
            If lobj Is DBNull.Value Then
                _special_restriction = Nothing
            Else
                _special_restriction = lobj
            End If
        End If

        If dict.TryGetValue("special_l2_begin", lobj) Then
            If lobj Is DBNull.Value Then
                _special_l2_begin = Nothing
            Else
                _special_l2_begin = lobj
            End If
        End If

        If dict.TryGetValue("special_l2_end", lobj) Then
            If lobj Is DBNull.Value Then
                _special_l2_end = Nothing
            Else
                _special_l2_end = lobj
            End If
        End If

        If dict.TryGetValue("special_l2_discount_perc", lobj) Then
            If lobj Is DBNull.Value Then
                _special_l2_discount_perc = Nothing
            Else
                _special_l2_discount_perc = lobj
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exports the backing fields, not the property getters, into a new dictionary of 49 entries,
    ''' one per column with no 'Stock' entry. Empty Nullable fields and Nothing strings are stored
    ''' as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(49)

        dict.Add("priceno", _priceno)

        dict.Add("inc_or_exc", _inc_or_exc)

        dict.Add("markup1", _markup1)

        dict.Add("markup10", _markup10)

        dict.Add("markup2", _markup2)

        dict.Add("markup3", _markup3)

        dict.Add("markup4", _markup4)

        dict.Add("markup5", _markup5)

        dict.Add("markup6", _markup6)

        dict.Add("markup7", _markup7)

        dict.Add("markup8", _markup8)

        dict.Add("markup9", _markup9)

        dict.Add("pr10_exc", _pr10_exc)

        dict.Add("pr10_inc", _pr10_inc)

        dict.Add("pr1_exc", _pr1_exc)

        dict.Add("pr1_inc", _pr1_inc)

        dict.Add("pr2_exc", _pr2_exc)

        dict.Add("pr2_inc", _pr2_inc)

        dict.Add("pr3_exc", _pr3_exc)

        dict.Add("pr3_inc", _pr3_inc)

        dict.Add("pr4_exc", _pr4_exc)

        dict.Add("pr4_inc", _pr4_inc)

        dict.Add("pr5_exc", _pr5_exc)

        dict.Add("pr5_inc", _pr5_inc)

        dict.Add("pr6_exc", _pr6_exc)

        dict.Add("pr6_inc", _pr6_inc)

        dict.Add("pr7_exc", _pr7_exc)

        dict.Add("pr7_inc", _pr7_inc)

        dict.Add("pr8_exc", _pr8_exc)

        dict.Add("pr8_inc", _pr8_inc)

        dict.Add("pr9_exc", _pr9_exc)

        dict.Add("pr9_inc", _pr9_inc)

        dict.Add("pricetype", _pricetype)

        dict.Add("special_begin", _special_begin)

        dict.Add("special_end", _special_end)

        dict.Add("special_exc", _special_exc)

        dict.Add("special_inc", _special_inc)

        ' Only the key is exported; the cached Stmaster object is not included.
        dict.Add("stockno", _stockno)


        dict.Add("unit_name", _unit_name)

        dict.Add("unit_quantity", _unit_quantity)

        dict.Add("is_stockholding", _is_stockholding)

        dict.Add("purorder_rounding", _purorder_rounding)

        dict.Add("visible_sales", _visible_sales)

        dict.Add("fixed_surcharge_incl", _fixed_surcharge_incl)

        dict.Add("special_while_stocklasts", _special_while_stocklasts)

        dict.Add("special_restriction", _special_restriction)

        dict.Add("special_l2_begin", _special_l2_begin)

        dict.Add("special_l2_end", _special_l2_end)

        dict.Add("special_l2_discount_perc", _special_l2_discount_perc)

        Return dict
    End Function

    ''' <summary>
    ''' Reads the reader's current row into backing fields. colidx maps column names to ordinals,
    ''' and a column missing from colidx is skipped so its field keeps its value. Like
    ''' _FromDictionary, it bypasses the setters, raises no notifications and leaves _Stock cached.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' ncolid is reused for every column and is read only after TryGetValue succeeds.
        Dim ncolid As Integer = 0

        If colidx.TryGetValue("priceno", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _priceno = Nothing
            Else
                ' GetInt32 relies on the provider returning a value readable as Int32; no
                ' conversion is attempted here.
                _priceno = reader.GetInt32(ncolid)
            End If
        End If

        If colidx.TryGetValue("inc_or_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _inc_or_exc = Nothing
            Else
                ' Strings are stored as read, with no 255-character cut.
                _inc_or_exc = reader.GetString(ncolid)
            End If
        End If

        If colidx.TryGetValue("markup1", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup1 = Nothing
            Else
                ' Only the upper bound applies on read: Math.Min caps the value at
                ' MaxValuePrecisionScale(10, 4), while a value below MinValuePrecisionScale(10, 4)
                ' is kept. Unlike in the setter, the cap applies whatever _ddx._loading is.
                _markup1 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup10", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup10 = Nothing
            Else
                _markup10 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup2", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup2 = Nothing
            Else
                _markup2 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup3", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup3 = Nothing
            Else
                _markup3 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup4", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup4 = Nothing
            Else
                _markup4 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup5", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup5 = Nothing
            Else
                _markup5 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup6", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup6 = Nothing
            Else
                _markup6 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup7", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup7 = Nothing
            Else
                _markup7 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup8", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup8 = Nothing
            Else
                _markup8 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("markup9", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _markup9 = Nothing
            Else
                _markup9 = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(10,4))
            End If
        End If

        If colidx.TryGetValue("pr10_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr10_exc = Nothing
            Else
                ' Price columns are capped with the (12, 2) upper bound, so a value above
                ' MaxValuePrecisionScale(12, 2) is replaced by that bound and lower values pass
                ' unchanged.
                _pr10_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr10_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr10_inc = Nothing
            Else
                _pr10_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr1_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr1_exc = Nothing
            Else
                _pr1_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr1_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr1_inc = Nothing
            Else
                _pr1_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr2_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr2_exc = Nothing
            Else
                _pr2_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr2_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr2_inc = Nothing
            Else
                _pr2_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr3_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr3_exc = Nothing
            Else
                _pr3_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr3_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr3_inc = Nothing
            Else
                _pr3_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr4_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr4_exc = Nothing
            Else
                _pr4_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr4_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr4_inc = Nothing
            Else
                _pr4_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr5_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr5_exc = Nothing
            Else
                _pr5_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr5_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr5_inc = Nothing
            Else
                _pr5_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr6_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr6_exc = Nothing
            Else
                _pr6_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr6_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr6_inc = Nothing
            Else
                _pr6_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr7_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr7_exc = Nothing
            Else
                _pr7_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr7_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr7_inc = Nothing
            Else
                _pr7_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr8_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr8_exc = Nothing
            Else
                _pr8_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr8_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr8_inc = Nothing
            Else
                _pr8_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr9_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr9_exc = Nothing
            Else
                _pr9_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pr9_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pr9_inc = Nothing
            Else
                _pr9_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("pricetype", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _pricetype = Nothing
            Else
                _pricetype = reader.GetString(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_begin", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_begin = Nothing
            Else
                ' A GetDateTime result is stored as a Nullable with a value; DBNull leaves it
                ' empty.
                _special_begin = reader.GetDateTime(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_end", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_end = Nothing
            Else
                _special_end = reader.GetDateTime(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_exc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_exc = Nothing
            Else
                _special_exc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("special_inc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_inc = Nothing
            Else
                _special_inc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("stockno", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _stockno = Nothing
            Else
                ' A database 0 stays 0 here, unlike in the stockno setter, which would store no
                ' value.
                _stockno = reader.GetInt32(ncolid)
            End If
        End If

        If colidx.TryGetValue("unit_name", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _unit_name = Nothing
            Else
                _unit_name = reader.GetString(ncolid)
            End If
        End If

        If colidx.TryGetValue("unit_quantity", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _unit_quantity = Nothing
            Else
                ' unit_quantity gets the (18, 6) cap on read, matching its setter's upper bound.
                _unit_quantity = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(18,6))
            End If
        End If

        If colidx.TryGetValue("is_stockholding", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _is_stockholding = Nothing
            Else
                ' DBNull gives False for the flag.
                _is_stockholding = reader.GetBoolean(ncolid)
            End If
        End If

        If colidx.TryGetValue("purorder_rounding", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _purorder_rounding = Nothing
            Else
                _purorder_rounding = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(18,6))
            End If
        End If

        If colidx.TryGetValue("visible_sales", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _visible_sales = Nothing
            Else
                _visible_sales = reader.GetBoolean(ncolid)
            End If
        End If

        If colidx.TryGetValue("fixed_surcharge_incl", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _fixed_surcharge_incl = Nothing
            Else
                _fixed_surcharge_incl = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(12,2))
            End If
        End If

        If colidx.TryGetValue("special_while_stocklasts", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_while_stocklasts = Nothing
            Else
                _special_while_stocklasts = reader.GetBoolean(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_restriction", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_restriction = Nothing
            Else
                ' Stored as read, with no 3-character cut.
                _special_restriction = reader.GetString(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_l2_begin", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_l2_begin = Nothing
            Else
                _special_l2_begin = reader.GetDateTime(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_l2_end", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_l2_end = Nothing
            Else
                _special_l2_end = reader.GetDateTime(ncolid)
            End If
        End If

        If colidx.TryGetValue("special_l2_discount_perc", ncolid) Then
            If reader.IsDBNull(ncolid) Then
                _special_l2_discount_perc = Nothing
            Else
                ' The percentage gets the (5, 2) cap on read; values below the minimum are kept.
                _special_l2_discount_perc = Math.Min(reader.GetDecimal(ncolid), MaxValuePrecisionScale(5,2))
            End If
        End If

    End Sub


End Class


End Namespace
