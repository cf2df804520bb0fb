' Holds one row of a read-only stock query and derives markup and margin figures from it. Each row
' covers one stock item: its main-unit selling price, its special-price dates and amounts, and the
' cost prices from its two most recent goods receivings. A row is filled either from a data reader
' through _FromSQLReader, which uses a map from column name to ordinal, or from a name/value
' dictionary through _FromDictionary, and _ToDictionary gives back the same lower-case keys. Both
' loaders write the backing fields directly, while the public setters raise PropertyHasChanged
' only when a value really differs. The markup, margin and percentage-change properties are
' recomputed on every read from the loaded cost and price fields and are not part of
' _ToDictionary.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Each instance is one result row; the class exposes no table name or primary key, so rows are
''' produced by the query text at the bottom rather than addressed by key.
''' </summary>
Public Class stock_receiving_pricechange_lookup
    Inherits DDBaseGeneric(Of stock_receiving_pricechange_lookup)

#Region "Properties"

    ''' <summary>
    ''' Returns the markup as a percentage of cost, rounded to two decimals. Example: cost 80 and
    ''' price 100 give (20 / 80) * 100 = 25.00, and cost 3 with price 4 gives 33.333..., which
    ''' becomes 33.33. A price below cost gives a negative markup.
    ''' </summary>
    Private Function Markup(cost As Decimal, price As Decimal) As Decimal
        ' A zero cost would make the Decimal division throw, so 100 is reported instead. Because
        ' the loaders turn a NULL cost into 0, an item with no matching receiving also ends up
        ' here; for example, prev cost 0 with any price gives MarkupPrev = 100.
        If cost = 0 Then Return 100
        ' Math.Round on a Decimal without a mode rounds a midpoint to the even digit: cost 200 and
        ' price 224.69 give exactly 12.345, which becomes 12.34, not 12.35.
        Return Math.Round(((price - cost) / cost) * 100, 2)
    End Function

    ''' <summary>
    ''' Compares the current pr10_exc with the cost from the second most recent receiving. With
    ''' grn_prev_costprice 80 and pr10_exc 120 it gives (40 / 80) * 100 = 50.00.
    ''' </summary>
    Public ReadOnly Property MarkupPrev As Decimal
        Get
            ' The same pr10_exc is used here and in MarkupLast, so any difference between the two
            ' markups comes from the cost change alone.
            Return Markup(grn_prev_costprice, pr10_exc)
        End Get
    End Property

    ''' <summary>
    ''' Built on MarkupPrev, so the zero-cost case reaches the margin helper as a markup of 100.
    ''' </summary>
    Public ReadOnly Property MarginPrev As Decimal
        Get
            ' The markup-to-margin conversion itself is done by Utils.MarkupToMargin, so both
            ' margins change together if that helper changes.
            Return Utils.MarkupToMargin(MarkupPrev)
        End Get
    End Property


    ''' <summary>
    ''' Same calculation against the most recent receiving's cost. With grn_last_costprice 100 and
    ''' pr10_exc 120 it gives 20.00, so next to the MarkupPrev example the markup dropped from 50 to
    ''' 20.
    ''' </summary>
    Public ReadOnly Property MarkupLast As Decimal
        Get
            ' The rounding in Markup happens before any later conversion or comparison, so the
            ' margin and change figures work from two-decimal markups.
            Return Markup(grn_last_costprice, pr10_exc)
        End Get
    End Property

    ''' <summary>
    ''' Margin counterpart of MarkupLast, obtained through the same helper as MarginPrev so the two
    ''' stay directly comparable.
    ''' </summary>
    Public ReadOnly Property MarginLast As Decimal
        Get
            ' Reads MarkupLast afresh on every call; nothing is cached between reads.
            Return Utils.MarkupToMargin(MarkupLast)
        End Get
    End Property

    ''' <summary>
    ''' Change from the previous receiving cost to the latest one. The older value is passed first,
    ''' matching the prev-then-last order used in the two properties below.
    ''' </summary>
    Public ReadOnly Property CostPriceChangePerc As Decimal
        Get
            ' Raw costs go in here, not rounded markups; when the item was received fewer than
            ' twice, the older cost is 0 from the NULL-to-0 loading rule.
            Return AppCore.Utils.PercentageChange(grn_prev_costprice, grn_last_costprice)
        End Get
    End Property

    ''' <summary>
    ''' Each read recomputes both markups from the current fields, so the result follows any later
    ''' change to grn_prev_costprice, grn_last_costprice or pr10_exc.
    ''' </summary>
    Public ReadOnly Property MarkupChangePerc As Decimal
        Get
            ' Using the MarkupPrev and MarkupLast examples, the inputs here would be 50.00 and
            ' 20.00.
            Return AppCore.Utils.PercentageChange(MarkupPrev, MarkupLast)
        End Get
    End Property

    ''' <summary>
    ''' Built from the two margins, which are built from the two markups, so one read of this
    ''' property runs Markup twice and the margin helper twice.
    ''' </summary>
    Public ReadOnly Property MarginChangePerc As Decimal
        Get
            ' The margin values are themselves derived, so this compares two conversions of
            ' rounded markups rather than raw prices.
            Return AppCore.Utils.PercentageChange(MarginPrev, MarginLast)
        End Get
    End Property

#End Region

#Region "Query Definition"
    'generate primarykey, tablename and column properties

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            ' The row comes from a multi-table query, so there is no single table name to report.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Marked IgnoreDataMember like the other key members, so data-contract serialization carries
    ''' only the column values.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            ' The getter always yields Nothing and the setter discards its value, so assigning a
            ' key leaves the row unchanged.
            Return Nothing
        End Get
        Set(value As Object)
            'do nothing here
        End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' An empty string, not Nothing, is what this row reports for the key column name.
            Return ""
        End Get
    End Property


    ''' <summary>
    '''  This property is automatically generated to validate the connected query.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1056:UriPropertiesShouldNotBeStrings")>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            ' A fixed literal, not computed from the SQL below, so editing the query text does not
            ' change it.
            Return "cb95f4622365e2808acbaa3413699b445f415da6"
        End Get
    End Property


#End Region

#Region "Column Properties"

    ''' <remarks>
    ''' underlying column type: System.Int32
    ''' </remarks>
    <DataMember>
    Public Overridable Property stockno As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable setter: the flag is raised only when the new value differs, so assigning
            ' the same number again sends no notification.
            Dim _changed As Boolean = False
            ' Assigning Nothing over Nothing is no change; assigning Nothing over a number is a
            ' change.
            If Not value.HasValue Then
                If _stockno.HasValue = True Then
                    _changed = True
                End If
            Else
                ' Equals boxes _stockno for the comparison, so a stored Nothing never equals a new
                ' number and the assignment is recorded.
                If Not value.Equals(_stockno) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                ' The field is updated before the notification, so anything reacting to
                ' PropertyHasChanged reads the new value.
                _stockno = value
                PropertyHasChanged(NameOf(stockno))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written directly by _FromDictionary and _FromSQLReader, which bypass PropertyHasChanged.
    ''' </summary>
    Private _stockno As System.Nullable(Of Integer)

    ''' <remarks>
    ''' underlying column type: System.String
    ''' </remarks>
    <DataMember>
    Public Overridable Property stcode As System.String
        Get
            Return _stcode
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            ' Nothing is tested first because calling Equals on a Nothing value would throw.
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    _changed = True
                End If
            Else
                ' String.Equals is an ordinal, case-sensitive comparison, so "ab" replacing "AB"
                ' counts as a change and notifies.
                If Not value.Equals(_stcode) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _stcode = value
                PropertyHasChanged(NameOf(stcode))
            End If
        End Set
    End Property
    Private _stcode As System.String

    ''' <remarks>
    ''' underlying column type: System.String
    ''' </remarks>
    <DataMember>
    Public Overridable Property description1 As System.String
        Get
            Return _description1
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_description1) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _description1 = value
                PropertyHasChanged(NameOf(description1))
            End If
        End Set
    End Property
    Private _description1 As System.String

    ''' <remarks>
    ''' underlying column type: System.Boolean
    ''' </remarks>
    <DataMember>
    Public Overridable Property use_group_pricing As System.Boolean
        Get
            Return _use_group_pricing
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            ' Boolean and Decimal values cannot be Nothing, so these setters compare with <>
            ' directly.
            If _use_group_pricing <> value Then
                _changed = True
            End If
            If _changed = True Then
                _use_group_pricing = value
                PropertyHasChanged(NameOf(use_group_pricing))
            End If
        End Set
    End Property
    Private _use_group_pricing As System.Boolean

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property avecopr As System.Decimal
        Get
            Return _avecopr
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            ' Decimal comparison is by numeric value, so 1.0 and 1.00 are equal and assigning one
            ' over the other sends no notification.
            If _avecopr <> value Then
                _changed = True
            End If
            If _changed = True Then
                _avecopr = value
                PropertyHasChanged(NameOf(avecopr))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The markup properties read the receiving costs and pr10_exc, not this field.
    ''' </summary>
    Private _avecopr As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property instock As System.Decimal
        Get
            Return _instock
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _instock <> value Then
                _changed = True
            End If
            If _changed = True Then
                _instock = value
                PropertyHasChanged(NameOf(instock))
            End If
        End Set
    End Property
    Private _instock As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.String
    ''' </remarks>
    <DataMember>
    Public Overridable Property pricetype As System.String
        Get
            Return _pricetype
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _pricetype IsNot Nothing Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_pricetype) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _pricetype = value
                PropertyHasChanged(NameOf(pricetype))
            End If
        End Set
    End Property
    Private _pricetype As System.String

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property pr10_exc As System.Decimal
        Get
            Return _pr10_exc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _pr10_exc <> value Then
                _changed = True
            End If
            If _changed = True Then
                _pr10_exc = value
                PropertyHasChanged(NameOf(pr10_exc))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Selling price shared by MarkupPrev and MarkupLast. The setter notifies only for pr10_exc,
    ''' not for the markup, margin or change properties that depend on it.
    ''' </summary>
    Private _pr10_exc As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property pr10_inc As System.Decimal
        Get
            Return _pr10_inc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _pr10_inc <> value Then
                _changed = True
            End If
            If _changed = True Then
                _pr10_inc = value
                PropertyHasChanged(NameOf(pr10_inc))
            End If
        End Set
    End Property
    Private _pr10_inc As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.DateTime
    ''' </remarks>
    <DataMember>
    Public Overridable Property special_begin As System.Nullable(Of Date)
        Get
            Return _special_begin
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _changed As Boolean = False
            If Not value.HasValue Then
                If _special_begin.HasValue = True Then
                    _changed = True
                End If
            Else
                ' DateTime equality compares ticks, so the same day at a different time of day
                ' counts as a change.
                If Not value.Equals(_special_begin) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _special_begin = value
                PropertyHasChanged(NameOf(special_begin))
            End If
        End Set
    End Property
    Private _special_begin As System.Nullable(Of Date)

    ''' <remarks>
    ''' underlying column type: System.DateTime
    ''' </remarks>
    <DataMember>
    Public Overridable Property special_end As System.Nullable(Of Date)
        Get
            Return _special_end
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _changed As Boolean = False
            If Not value.HasValue Then
                If _special_end.HasValue = True Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_special_end) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _special_end = value
                PropertyHasChanged(NameOf(special_end))
            End If
        End Set
    End Property
    Private _special_end As System.Nullable(Of Date)

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property special_exc As System.Decimal
        Get
            Return _special_exc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _special_exc <> value Then
                _changed = True
            End If
            If _changed = True Then
                _special_exc = value
                PropertyHasChanged(NameOf(special_exc))
            End If
        End Set
    End Property
    Private _special_exc As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property special_inc As System.Decimal
        Get
            Return _special_inc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _special_inc <> value Then
                _changed = True
            End If
            If _changed = True Then
                _special_inc = value
                PropertyHasChanged(NameOf(special_inc))
            End If
        End Set
    End Property
    Private _special_inc As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Boolean
    ''' </remarks>
    <DataMember>
    Public Overridable Property special_while_stocklasts As System.Boolean
        Get
            Return _special_while_stocklasts
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            If _special_while_stocklasts <> value Then
                _changed = True
            End If
            If _changed = True Then
                _special_while_stocklasts = value
                PropertyHasChanged(NameOf(special_while_stocklasts))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not part of the SQL test that produces special_active, which looks only at the begin and end
    ''' dates.
    ''' </summary>
    Private _special_while_stocklasts As System.Boolean

    ''' <remarks>
    ''' underlying column type: System.Boolean
    ''' </remarks>
    <DataMember>
    Public Overridable Property special_active As System.Boolean
        Get
            Return _special_active
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            If _special_active <> value Then
                _changed = True
            End If
            If _changed = True Then
                _special_active = value
                PropertyHasChanged(NameOf(special_active))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the flag computed by the query; it is not recalculated here when special_begin or
    ''' special_end is changed on the object.
    ''' </summary>
    Private _special_active As System.Boolean

    ''' <remarks>
    ''' underlying column type: System.Int32
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_last_grvno As System.Nullable(Of Integer)
        Get
            Return _grn_last_grvno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False
            If Not value.HasValue Then
                If _grn_last_grvno.HasValue = True Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_grn_last_grvno) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _grn_last_grvno = value
                PropertyHasChanged(NameOf(grn_last_grvno))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing when the item has never been received, because the left join to the latest receiving
    ''' then finds no row.
    ''' </summary>
    Private _grn_last_grvno As System.Nullable(Of Integer)

    ''' <remarks>
    ''' underlying column type: System.DateTime
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_last_arrived_date As System.Nullable(Of Date)
        Get
            Return _grn_last_arrived_date
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _changed As Boolean = False
            If Not value.HasValue Then
                If _grn_last_arrived_date.HasValue = True Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_grn_last_arrived_date) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _grn_last_arrived_date = value
                PropertyHasChanged(NameOf(grn_last_arrived_date))
            End If
        End Set
    End Property
    Private _grn_last_arrived_date As System.Nullable(Of Date)

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_last_unit_price_exc As System.Decimal
        Get
            Return _grn_last_unit_price_exc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _grn_last_unit_price_exc <> value Then
                _changed = True
            End If
            If _changed = True Then
                _grn_last_unit_price_exc = value
                PropertyHasChanged(NameOf(grn_last_unit_price_exc))
            End If
        End Set
    End Property
    Private _grn_last_unit_price_exc As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_last_costprice As System.Decimal
        Get
            Return _grn_last_costprice
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _grn_last_costprice <> value Then
                _changed = True
            End If
            If _changed = True Then
                _grn_last_costprice = value
                PropertyHasChanged(NameOf(grn_last_costprice))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Zero when the row has no latest receiving line, since NULL is loaded as 0; MarkupLast then
    ''' reports 100.
    ''' </summary>
    Private _grn_last_costprice As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Int32
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_prev_grvno As System.Nullable(Of Integer)
        Get
            Return _grn_prev_grvno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim _changed As Boolean = False
            If Not value.HasValue Then
                If _grn_prev_grvno.HasValue = True Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_grn_prev_grvno) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _grn_prev_grvno = value
                PropertyHasChanged(NameOf(grn_prev_grvno))
            End If
        End Set
    End Property
    Private _grn_prev_grvno As System.Nullable(Of Integer)

    ''' <remarks>
    ''' underlying column type: System.DateTime
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_prev_arrived_date As System.Nullable(Of Date)
        Get
            Return _grn_prev_arrived_date
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _changed As Boolean = False
            If Not value.HasValue Then
                If _grn_prev_arrived_date.HasValue = True Then
                    _changed = True
                End If
            Else
                If Not value.Equals(_grn_prev_arrived_date) Then
                    _changed = True
                End If
            End If
            If _changed = True Then
                _grn_prev_arrived_date = value
                PropertyHasChanged(NameOf(grn_prev_arrived_date))
            End If
        End Set
    End Property
    Private _grn_prev_arrived_date As System.Nullable(Of Date)

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_prev_unit_price_exc As System.Decimal
        Get
            Return _grn_prev_unit_price_exc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _grn_prev_unit_price_exc <> value Then
                _changed = True
            End If
            If _changed = True Then
                _grn_prev_unit_price_exc = value
                PropertyHasChanged(NameOf(grn_prev_unit_price_exc))
            End If
        End Set
    End Property
    Private _grn_prev_unit_price_exc As System.Decimal

    ''' <remarks>
    ''' underlying column type: System.Decimal
    ''' </remarks>
    <DataMember>
    Public Overridable Property grn_prev_costprice As System.Decimal
        Get
            Return _grn_prev_costprice
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If _grn_prev_costprice <> value Then
                _changed = True
            End If
            If _changed = True Then
                _grn_prev_costprice = value
                PropertyHasChanged(NameOf(grn_prev_costprice))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Zero for an item received fewer than twice, because the row-2 join then finds nothing;
    ''' MarkupPrev then reports 100, and the cost change compares 0 with the latest cost.
    ''' </summary>
    Private _grn_prev_costprice As System.Decimal

#End Region

#Region "Data"

    ''' <summary>
    ''' Lists all 23 columns with their CLR types, under the same lower-case names used by the
    ''' loaders and _ToDictionary; a new column has to be added consistently in all of these places.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' A capacity of 23 matches the entry count, so the dictionary does not grow while it is
        ' filled.
        Dim ht As New Dictionary(Of String, Type)(23)

        ht("stockno") = GetType(System.Nullable(Of Integer))
        ht("stcode") = GetType(System.String)
        ht("description1") = GetType(System.String)
        ht("use_group_pricing") = GetType(System.Boolean)
        ht("avecopr") = GetType(System.Decimal)
        ht("instock") = GetType(System.Decimal)
        ht("pricetype") = GetType(System.String)
        ht("pr10_exc") = GetType(System.Decimal)
        ht("pr10_inc") = GetType(System.Decimal)
        ht("special_begin") = GetType(System.Nullable(Of Date))
        ht("special_end") = GetType(System.Nullable(Of Date))
        ht("special_exc") = GetType(System.Decimal)
        ht("special_inc") = GetType(System.Decimal)
        ht("special_while_stocklasts") = GetType(System.Boolean)
        ht("special_active") = GetType(System.Boolean)
        ht("grn_last_grvno") = GetType(System.Nullable(Of Integer))
        ht("grn_last_arrived_date") = GetType(System.Nullable(Of Date))
        ht("grn_last_unit_price_exc") = GetType(System.Decimal)
        ht("grn_last_costprice") = GetType(System.Decimal)
        ht("grn_prev_grvno") = GetType(System.Nullable(Of Integer))
        ht("grn_prev_arrived_date") = GetType(System.Nullable(Of Date))
        ht("grn_prev_unit_price_exc") = GetType(System.Decimal)
        ht("grn_prev_costprice") = GetType(System.Decimal)

        Return ht
    End Function

    ''' <summary>
    ''' Copies values only for the keys present; a missing key leaves that field as it was, so a
    ''' partial dictionary updates only those columns. DBNull becomes Nothing for strings and
    ''' nullable types, 0 for decimals and False for booleans, the same rules as the reader path. No
    ''' change notification is raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' value is reused for every lookup; TryGetValue overwrites it each time, and it is only
        ' read inside the branch where the key was found.
        Dim value As Object = Nothing

        If dict.TryGetValue("stockno", value) Then
            If value Is System.DBNull.Value Then
                _stockno = Nothing
            Else
                ' CType from Object converts at run time; a value that cannot be converted throws,
                ' leaving the fields assigned earlier in this method already overwritten.
                _stockno = CType(value, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("stcode", value) Then
            If value Is System.DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CType(value, System.String)
            End If
        End If

        If dict.TryGetValue("description1", value) Then
            If value Is System.DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CType(value, System.String)
            End If
        End If

        If dict.TryGetValue("use_group_pricing", value) Then
            If value Is System.DBNull.Value Then
                ' A NULL flag becomes False, so it reads the same afterwards as an explicit false.
                _use_group_pricing = False
            Else
                _use_group_pricing = CType(value, System.Boolean)
            End If
        End If

        If dict.TryGetValue("avecopr", value) Then
            If value Is System.DBNull.Value Then
                ' A NULL decimal becomes 0 and cannot afterwards be told apart from a stored zero.
                _avecopr = 0
            Else
                _avecopr = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("instock", value) Then
            If value Is System.DBNull.Value Then
                _instock = 0
            Else
                _instock = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("pricetype", value) Then
            If value Is System.DBNull.Value Then
                _pricetype = Nothing
            Else
                _pricetype = CType(value, System.String)
            End If
        End If

        ' A 0 here drives both markups negative for any positive cost, because the price is the
        ' numerator side of Markup.
        If dict.TryGetValue("pr10_exc", value) Then
            If value Is System.DBNull.Value Then
                _pr10_exc = 0
            Else
                _pr10_exc = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("pr10_inc", value) Then
            If value Is System.DBNull.Value Then
                _pr10_inc = 0
            Else
                _pr10_inc = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("special_begin", value) Then
            If value Is System.DBNull.Value Then
                _special_begin = Nothing
            Else
                _special_begin = CType(value, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("special_end", value) Then
            If value Is System.DBNull.Value Then
                _special_end = Nothing
            Else
                _special_end = CType(value, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("special_exc", value) Then
            If value Is System.DBNull.Value Then
                _special_exc = 0
            Else
                _special_exc = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("special_inc", value) Then
            If value Is System.DBNull.Value Then
                _special_inc = 0
            Else
                _special_inc = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("special_while_stocklasts", value) Then
            If value Is System.DBNull.Value Then
                _special_while_stocklasts = False
            Else
                _special_while_stocklasts = CType(value, System.Boolean)
            End If
        End If

        If dict.TryGetValue("special_active", value) Then
            If value Is System.DBNull.Value Then
                _special_active = False
            Else
                _special_active = CType(value, System.Boolean)
            End If
        End If

        If dict.TryGetValue("grn_last_grvno", value) Then
            If value Is System.DBNull.Value Then
                _grn_last_grvno = Nothing
            Else
                _grn_last_grvno = CType(value, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("grn_last_arrived_date", value) Then
            If value Is System.DBNull.Value Then
                _grn_last_arrived_date = Nothing
            Else
                _grn_last_arrived_date = CType(value, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("grn_last_unit_price_exc", value) Then
            If value Is System.DBNull.Value Then
                _grn_last_unit_price_exc = 0
            Else
                _grn_last_unit_price_exc = CType(value, System.Decimal)
            End If
        End If

        ' A 0 here sends MarkupLast into its zero-cost branch, giving 100.
        If dict.TryGetValue("grn_last_costprice", value) Then
            If value Is System.DBNull.Value Then
                _grn_last_costprice = 0
            Else
                _grn_last_costprice = CType(value, System.Decimal)
            End If
        End If

        If dict.TryGetValue("grn_prev_grvno", value) Then
            If value Is System.DBNull.Value Then
                _grn_prev_grvno = Nothing
            Else
                _grn_prev_grvno = CType(value, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("grn_prev_arrived_date", value) Then
            If value Is System.DBNull.Value Then
                _grn_prev_arrived_date = Nothing
            Else
                _grn_prev_arrived_date = CType(value, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("grn_prev_unit_price_exc", value) Then
            If value Is System.DBNull.Value Then
                _grn_prev_unit_price_exc = 0
            Else
                _grn_prev_unit_price_exc = CType(value, System.Decimal)
            End If
        End If

        ' Same rule for the previous cost; an item with only one receiving gets 0 here and
        ' MarkupPrev = 100.
        If dict.TryGetValue("grn_prev_costprice", value) Then
            If value Is System.DBNull.Value Then
                _grn_prev_costprice = 0
            Else
                _grn_prev_costprice = CType(value, System.Decimal)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reverse of _FromDictionary, built from the backing fields with the same keys. Nullable
    ''' fields without a value are stored as Nothing, not DBNull, and _FromDictionary accepts
    ''' either. The computed markup, margin and change values are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)

        ' Capacity 23 matches the 23 keys written below.
        Dim ht As New Dictionary(Of String, Object)(23)

        ht("stockno") = _stockno
        ht("stcode") = _stcode
        ht("description1") = _description1
        ht("use_group_pricing") = _use_group_pricing
        ht("avecopr") = _avecopr
        ht("instock") = _instock
        ht("pricetype") = _pricetype
        ht("pr10_exc") = _pr10_exc
        ht("pr10_inc") = _pr10_inc
        ht("special_begin") = _special_begin
        ht("special_end") = _special_end
        ht("special_exc") = _special_exc
        ht("special_inc") = _special_inc
        ht("special_while_stocklasts") = _special_while_stocklasts
        ht("special_active") = _special_active
        ht("grn_last_grvno") = _grn_last_grvno
        ht("grn_last_arrived_date") = _grn_last_arrived_date
        ht("grn_last_unit_price_exc") = _grn_last_unit_price_exc
        ht("grn_last_costprice") = _grn_last_costprice
        ht("grn_prev_grvno") = _grn_prev_grvno
        ht("grn_prev_arrived_date") = _grn_prev_arrived_date
        ht("grn_prev_unit_price_exc") = _grn_prev_unit_price_exc
        ht("grn_prev_costprice") = _grn_prev_costprice

        Return ht

    End Function

#End Region

#Region " SQL Tables / Views Used (JOINS)"

#End Region

#Region " Searchable Column Names "

#End Region

#Region " SQL Query "

    ''' <summary>
    ''' Reads the current reader row, using colidx to find each column's ordinal by lower-case name.
    ''' A column absent from the map is skipped and keeps its field value, so the map's keys must
    ''' match these names.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        ' i receives each ordinal from TryGetValue and is used only inside the matching branch.
        Dim i as Integer = 0

        If colidx.TryGetValue("stockno", i) Then
            ' IsDBNull is checked before each typed getter, so a NULL column is never read through
            ' GetInt32, GetString and the like; it gets the same Nothing, 0 or False defaults as
            ' _FromDictionary.
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                ' The typed getters expect the column to hold the matching type, here a 32-bit
                ' integer.
                _stockno = CType(reader.GetInt32(i), System.Nullable(Of Integer))
            End If
        End If

        If colidx.TryGetValue("stcode", i) Then
            If reader.IsDBNull(i) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("description1", i) Then
            If reader.IsDBNull(i) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("use_group_pricing", i) Then
            If reader.IsDBNull(i) Then
                _use_group_pricing = False
            Else
                _use_group_pricing = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("avecopr", i) Then
            If reader.IsDBNull(i) Then
                _avecopr = 0
            Else
                _avecopr = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("instock", i) Then
            If reader.IsDBNull(i) Then
                _instock = 0
            Else
                _instock = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pricetype", i) Then
            If reader.IsDBNull(i) Then
                _pricetype = Nothing
            Else
                _pricetype = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("pr10_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr10_exc = 0
            Else
                _pr10_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr10_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr10_inc = 0
            Else
                _pr10_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("special_begin", i) Then
            If reader.IsDBNull(i) Then
                _special_begin = Nothing
            Else
                _special_begin = CType(reader.GetDateTime(i), System.Nullable(Of Date))
            End If
        End If

        If colidx.TryGetValue("special_end", i) Then
            If reader.IsDBNull(i) Then
                _special_end = Nothing
            Else
                _special_end = CType(reader.GetDateTime(i), System.Nullable(Of Date))
            End If
        End If

        If colidx.TryGetValue("special_exc", i) Then
            If reader.IsDBNull(i) Then
                _special_exc = 0
            Else
                _special_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("special_inc", i) Then
            If reader.IsDBNull(i) Then
                _special_inc = 0
            Else
                _special_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("special_while_stocklasts", i) Then
            If reader.IsDBNull(i) Then
                _special_while_stocklasts = False
            Else
                _special_while_stocklasts = reader.GetBoolean(i)
            End If
        End If

        ' SPECIAL_ACTIVE comes from the query's iif expression as 1 or 0 and is read here with
        ' GetBoolean.
        If colidx.TryGetValue("special_active", i) Then
            If reader.IsDBNull(i) Then
                _special_active = False
            Else
                _special_active = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("grn_last_grvno", i) Then
            If reader.IsDBNull(i) Then
                _grn_last_grvno = Nothing
            Else
                _grn_last_grvno = CType(reader.GetInt32(i), System.Nullable(Of Integer))
            End If
        End If

        If colidx.TryGetValue("grn_last_arrived_date", i) Then
            If reader.IsDBNull(i) Then
                _grn_last_arrived_date = Nothing
            Else
                _grn_last_arrived_date = CType(reader.GetDateTime(i), System.Nullable(Of Date))
            End If
        End If

        If colidx.TryGetValue("grn_last_unit_price_exc", i) Then
            If reader.IsDBNull(i) Then
                _grn_last_unit_price_exc = 0
            Else
                _grn_last_unit_price_exc = reader.GetDecimal(i)
            End If
        End If

        ' Same NULL-to-0 rule as _FromDictionary, so both loading paths yield identical markups
        ' for the same data.
        If colidx.TryGetValue("grn_last_costprice", i) Then
            If reader.IsDBNull(i) Then
                _grn_last_costprice = 0
            Else
                _grn_last_costprice = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("grn_prev_grvno", i) Then
            If reader.IsDBNull(i) Then
                _grn_prev_grvno = Nothing
            Else
                _grn_prev_grvno = CType(reader.GetInt32(i), System.Nullable(Of Integer))
            End If
        End If

        If colidx.TryGetValue("grn_prev_arrived_date", i) Then
            If reader.IsDBNull(i) Then
                _grn_prev_arrived_date = Nothing
            Else
                _grn_prev_arrived_date = CType(reader.GetDateTime(i), System.Nullable(Of Date))
            End If
        End If

        If colidx.TryGetValue("grn_prev_unit_price_exc", i) Then
            If reader.IsDBNull(i) Then
                _grn_prev_unit_price_exc = 0
            Else
                _grn_prev_unit_price_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("grn_prev_costprice", i) Then
            If reader.IsDBNull(i) Then
                _grn_prev_costprice = 0
            Else
                _grn_prev_costprice = reader.GetDecimal(i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The query is an XML literal with a CDATA section, so the &gt;= and &lt;= comparisons need no
    ''' escaping; .Value returns the plain text.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Each stock item is joined to its main unit price row with an inner join, so items
            ' without one are left out. Two correlated subqueries sort the item's receivings by
            ' ARRIVED_DATE, then auditno, newest first: row 1 is the latest receiving and row 2
            ' the previous one. Left joins keep items received once or never, with NULL receiving
            ' columns. SPECIAL_ACTIVE is 1 only when today falls between the begin and end dates
            ' inclusive; a NULL date makes it 0.
            Return <sql><![CDATA[select 
stmaster.stockno,
stcode,
stmaster.DESCRIPTION1,
stmaster.USE_GROUP_PRICING,
stmaster.AVECOPR,
stmaster.INSTOCK,

main_unit.PRICETYPE,
main_unit.PR10_EXC,
main_unit.PR10_INC,
  main_unit.SPECIAL_BEGIN,
  main_unit.SPECIAL_END,
  main_unit.SPECIAL_EXC,
  main_unit.SPECIAL_INC,    
  main_unit.special_while_stocklasts,
  iif(CURRENT_DATE >= main_unit.SPECIAL_begin AND CURRENT_DATE <= main_unit.SPECIAL_END,1,0) as SPECIAL_ACTIVE,


GRN_LAST.GRVNO as GRN_LAST_GRVNO,
GRN_LAST.ARRIVED_DATE as GRN_LAST_ARRIVED_DATE,
GRN_LAST_DETAIL.UNIT_PRICE_EXC as GRN_LAST_UNIT_PRICE_EXC, 
GRN_LAST_DETAIL.COSTPRICE as GRN_LAST_COSTPRICE,

GRN_PREV.GRVNO as GRN_PREV_GRVNO,
GRN_PREV.ARRIVED_DATE as GRN_PREV_ARRIVED_DATE,
GRN_PREV_DETAIL.UNIT_PRICE_EXC as GRN_PREV_UNIT_PRICE_EXC,
GRN_PREV_DETAIL.COSTPRICE as GRN_PREV_COSTPRICE

from
stmaster

inner join STOCK_UNIT_PRICE as main_unit on (stmaster.MAIN_UNITNO = main_unit.PRICENO)

left join ST_GOODS_RECEIVING  as GRN_LAST on GRN_LAST.GRVNO = (
select ST_GOODS_RECEIVING.GRVNO 
from ST_GOODS_RECEIVING_DETAIL 
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
WHERE ST_GOODS_RECEIVING_DETAIL.stockno = stmaster.stockno
order by ARRIVED_DATE desc,ST_GOODS_RECEIVING.auditno desc
rows 1 to 1
)

left join  ST_GOODS_RECEIVING_DETAIL as GRN_LAST_DETAIL ON GRN_LAST_DETAIL.grvno = GRN_LAST.grvno AND GRN_LAST_DETAIL.stockno = stmaster.stockno  

left join ST_GOODS_RECEIVING  as GRN_PREV on GRN_PREV.GRVNO = (
select ST_GOODS_RECEIVING.GRVNO 
from ST_GOODS_RECEIVING_DETAIL 
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
WHERE ST_GOODS_RECEIVING_DETAIL.stockno = stmaster.stockno
order by ARRIVED_DATE desc,ST_GOODS_RECEIVING.auditno desc
rows 2 to 2
) 

left join  ST_GOODS_RECEIVING_DETAIL as GRN_PREV_DETAIL ON GRN_PREV_DETAIL.grvno = GRN_PREV.grvno AND GRN_PREV_DETAIL.stockno = stmaster.stockno

order by stcode asc]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Wraps a separate copy of the select text in SELECT count(*) FROM (...), so it counts the
    ''' rows the select returns; an edit to one literal has to be repeated in the other to keep the
    ''' counts matching.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' The trailing closing parenthesis closes the derived table around the copied select,
            ' including its ORDER BY clause.
            Return <sql><![CDATA[SELECT count(*) FROM (select 
stmaster.stockno,
stcode,
stmaster.DESCRIPTION1,
stmaster.USE_GROUP_PRICING,
stmaster.AVECOPR,
stmaster.INSTOCK,

main_unit.PRICETYPE,
main_unit.PR10_EXC,
main_unit.PR10_INC,
  main_unit.SPECIAL_BEGIN,
  main_unit.SPECIAL_END,
  main_unit.SPECIAL_EXC,
  main_unit.SPECIAL_INC,    
  main_unit.special_while_stocklasts,
  iif(CURRENT_DATE >= main_unit.SPECIAL_begin AND CURRENT_DATE <= main_unit.SPECIAL_END,1,0) as SPECIAL_ACTIVE,


GRN_LAST.GRVNO as GRN_LAST_GRVNO,
GRN_LAST.ARRIVED_DATE as GRN_LAST_ARRIVED_DATE,
GRN_LAST_DETAIL.UNIT_PRICE_EXC as GRN_LAST_UNIT_PRICE_EXC, 
GRN_LAST_DETAIL.COSTPRICE as GRN_LAST_COSTPRICE,

GRN_PREV.GRVNO as GRN_PREV_GRVNO,
GRN_PREV.ARRIVED_DATE as GRN_PREV_ARRIVED_DATE,
GRN_PREV_DETAIL.UNIT_PRICE_EXC as GRN_PREV_UNIT_PRICE_EXC,
GRN_PREV_DETAIL.COSTPRICE as GRN_PREV_COSTPRICE

from
stmaster

inner join STOCK_UNIT_PRICE as main_unit on (stmaster.MAIN_UNITNO = main_unit.PRICENO)

left join ST_GOODS_RECEIVING  as GRN_LAST on GRN_LAST.GRVNO = (
select ST_GOODS_RECEIVING.GRVNO 
from ST_GOODS_RECEIVING_DETAIL 
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
WHERE ST_GOODS_RECEIVING_DETAIL.stockno = stmaster.stockno
order by ARRIVED_DATE desc,ST_GOODS_RECEIVING.auditno desc
rows 1 to 1
)

left join  ST_GOODS_RECEIVING_DETAIL as GRN_LAST_DETAIL ON GRN_LAST_DETAIL.grvno = GRN_LAST.grvno AND GRN_LAST_DETAIL.stockno = stmaster.stockno  

left join ST_GOODS_RECEIVING  as GRN_PREV on GRN_PREV.GRVNO = (
select ST_GOODS_RECEIVING.GRVNO 
from ST_GOODS_RECEIVING_DETAIL 
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
WHERE ST_GOODS_RECEIVING_DETAIL.stockno = stmaster.stockno
order by ARRIVED_DATE desc,ST_GOODS_RECEIVING.auditno desc
rows 2 to 2
) 

left join  ST_GOODS_RECEIVING_DETAIL as GRN_PREV_DETAIL ON GRN_PREV_DETAIL.grvno = GRN_PREV.grvno AND GRN_PREV_DETAIL.stockno = stmaster.stockno

order by stcode asc)]]></sql>.Value
        End Get
    End Property


#End Region

End Class
End Namespace
