' Holds one row of a stock markup comparison: for each stock item and sell unit it carries the ten
' price levels, the supplier, a cost under one of three bases, and the percentage markup of each
' price over that cost. The SQL in __SQL_Select_All computes every derived value, cost and mu1 to
' mu10 included, and the class itself does no arithmetic on them. Rows are filled either by
' _FromSQLReader, from a data reader plus a name-to-position index, or by _FromDictionary.
' _ToDictionary produces the dictionary form that _FromDictionary reads back. Both loaders write
' backing fields directly, while the property setters raise PropertyHasChanged only on a real
' change. _Fields, the two loaders and _ToDictionary share one list of lower-case field names,
' which must stay in step with the column names and aliases of the SQL.
Imports BluePrint.DataLayer
Imports directCore
Imports BluePrint.BaseTemplates.BaseDataObjects
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization
Namespace Queries

''' <summary>
''' Read-only result row of a UNION query, not a table record: __table, __primarykey and __pkcolname
''' give no table and no key. Each stock item and sell unit yields up to three rows, one per cost
''' basis, told apart by costtype. A row holds the unit's ten price levels, the supplier, the
''' derived cost, and the markup percentage of each price level over that cost.
''' </summary>
Public Class stock_markup_compare
    Inherits DDBaseGeneric(Of stock_markup_compare)

    ''' <summary>
    ''' The setter raises PropertyHasChanged only on a real change. Null to null and equal strings
    ''' are no-ops, so assigning the same value again does not mark the record changed.
    ''' String.Equals is ordinal and case-sensitive, so a change of letter case alone counts as a
    ''' change.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property description1() As System.String
        Get
            ' The getter hands back the stored reference unchanged. _FromDictionary and
            ' _FromSQLReader fill _description1 without going through the setter, so a value read
            ' here straight after loading was never announced by PropertyHasChanged, and handlers
            ' only hear of later edits made through this property.
            Return _description1
        End Get
        Set(ByVal Value As System.String)
            ' changed starts False and only the two tests below can set it, so a path that passes
            ' neither, such as Nothing assigned over Nothing, leaves the field and the change
            ' tracking untouched.
            Dim changed As Boolean = False
            ' Nothing is handled first because calling Equals on a Nothing reference would throw
            ' NullReferenceException; the Else branch can call Value.Equals only because Value is
            ' known there to be a real string.
            If Value Is Nothing Then
                If _description1 IsNot Nothing Then
                    changed = True
                End If
            Else
                ' When the field is still Nothing, Value.Equals(Nothing) returns False, so any
                ' string over Nothing counts as a change. Example: the field is Nothing and "ABC"
                ' is assigned; Equals gives False, changed becomes True, the field takes "ABC" and
                ' one notification fires. Assigning "ABC" again then gives True from Equals and
                ' nothing happens.
                If Not Value.Equals(_description1) Then
                    changed = True
                End If
            End If

            If changed Then
                ' The field is stored before PropertyHasChanged runs, so handlers read the new
                ' value.
                _description1 = Value
                ' The name is passed as a literal string, so renaming the property without editing
                ' this text would leave its notifications under the old name.
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for description1. A Dim at class level is private, and the field starts as
    ''' Nothing until a loader or the setter fills it.
    ''' </summary>
    Dim _description1 As System.String

    ''' <summary>
    ''' Comes from STMASTER.STCODE and is repeated on every row the query returns for the item, once
    ''' for each sell unit and cost basis, so on its own it does not single out a row.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property stcode() As System.String
        Get
            Return _stcode
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _stcode IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not Value.Equals(_stcode) Then
                    changed = True
                End If
            End If

            If changed Then
                _stcode = Value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    Dim _stcode As System.String

    ''' <summary>
    ''' Nullable, so that a null STOCKNO survives loading. The setter treats no value to no value as
    ''' unchanged and otherwise compares by value.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property stockno() As System.Nullable(Of System.Int32)
        Get
            ' Returns the Nullable as stored. HasValue is False when STOCKNO was null in the
            ' reader, when the dictionary entry was DBNull or Nothing, or when nothing has loaded
            ' the row yet.
            Return _stockno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            ' HasValue on the incoming value is tested first so that the empty case is settled
            ' without Equals: an empty value over an empty field falls through with changed still
            ' False, and an empty value over 7 marks a change.
            If Not Value.HasValue Then
                If _stockno.HasValue Then
                    changed = True
                End If
            Else
                ' Nullable Equals boxes the stored value for comparison. When _stockno is empty,
                ' the boxed form is Nothing and Equals returns False, so 7 over empty is a change
                ' while 7 over 7 is not. It compares values, so two separate Nullables holding 7
                ' count as equal.
                If Not Value.Equals(_stockno) Then
                    changed = True
                End If
            End If

            If changed Then
                _stockno = Value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty Nullable, so a row that has not been loaded has no stockno rather than 0.
    ''' </summary>
    Dim _stockno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Decimal fields have no null state. A null column or dictionary entry becomes 0, so 0 here
    ''' cannot be told apart from a missing value.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property averagesales() As System.Decimal
        Get
            ' Passed through unchanged from STMASTER.AVERAGESALES, so every sell unit and cost
            ' basis row of one item carries the same value.
            Return _averagesales
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            ' The <> comparison is by numeric value, so assigning 1.00 over 1.0 raises no change
            ' and keeps the stored value with its old scale.
            If _averagesales <> Value Then
                changed = True
            End If

            If changed Then
                _averagesales = Value
                ' A new object already holds 0, so assigning 0 to a fresh row raises no
                ' notification; only a different number does. The field is stored before the call,
                ' so a handler reading averagesales gets the new value.
                PropertyHasChanged("averagesales")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0 like every Decimal field in this class, so a row never loaded shows 0 here.
    ''' </summary>
    Dim _averagesales As System.Decimal

    ''' <summary>
    ''' Filled from STMASTER.DATESOLD through the last_date_sold alias. It is empty when DATESOLD is
    ''' null.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property last_date_sold() As System.Nullable(Of System.DateTime)
        Get
            ' The query applies no condition to DATESOLD, so rows whose DATESOLD is null are still
            ' returned and carry an empty value here.
            Return _last_date_sold
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If Not Value.HasValue Then
                If _last_date_sold.HasValue Then
                    changed = True
                End If
            Else
                ' DateTime equality compares only the tick count, so two values with the same
                ' ticks but a different Kind count as equal and raise no change.
                If Not Value.Equals(_last_date_sold) Then
                    changed = True
                End If
            End If

            If changed Then
                _last_date_sold = Value
                PropertyHasChanged("last_date_sold")
            End If
        End Set
    End Property

    Dim _last_date_sold As System.Nullable(Of System.DateTime)

    ''' <summary>
    ''' Taken from the STOCK_UNIT_PRICE row joined on STOCKNO. An item with several STOCK_UNIT_PRICE
    ''' rows yields one set of rows per unit, each repeated for the cost bases, and unit_name
    ''' together with unit_quantity is what separates those sets.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property unit_name() As System.String
        Get
            Return _unit_name
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _unit_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not Value.Equals(_unit_name) Then
                    changed = True
                End If
            End If

            If changed Then
                _unit_name = Value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property

    Dim _unit_name As System.String

    ''' <summary>
    ''' Quantity of the sell unit, which scales the cost in every branch. With a buying unit of 12
    ''' and this at 6, half the buying-unit cost is charged, since 6 / 12 = 0.5. The Avg Cost branch
    ''' multiplies AVECOPR by this value directly.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property unit_quantity() As System.Decimal
        Get
            ' Returned as loaded. The query used this quantity to derive cost, but nothing in this
            ' class repeats that step, so a new unit_quantity leaves cost and the markups as they
            ' were.
            Return _unit_quantity
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _unit_quantity <> Value Then
                changed = True
            End If

            If changed Then
                ' Stored before the notification, as in the other setters. A handler reacting to
                ' unit_quantity therefore sees the new quantity next to the old cost, since no
                ' other field is updated here.
                _unit_quantity = Value
                PropertyHasChanged("unit_quantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0, and a null UNIT_QUANTITY from the reader also lands as 0.
    ''' </summary>
    Dim _unit_quantity As System.Decimal

    ''' <summary>
    ''' Level 1 price of this sell unit. mu1 is the markup of this value over cost. pr2_exc to
    ''' pr10_exc follow the same pattern for levels 2 to 10.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property pr1_exc() As System.Decimal
        Get
            ' Returned as loaded and not recomputed from cost or mu1, so editing pr1_exc on a
            ' loaded row leaves mu1 describing the old price.
            Return _pr1_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            ' No range check is made: negative or zero prices are stored as given. In the query a
            ' price below cost yields a negative markup; for example, cost 10.00 and price 8.00
            ' give (8 - 10) / 10 * 100 = -20.
            If _pr1_exc <> Value Then
                changed = True
            End If

            If changed Then
                ' Written before PropertyHasChanged, so a handler that reads pr1_exc sees the new
                ' price next to the mu1 computed for the old one.
                _pr1_exc = Value
                PropertyHasChanged("pr1_exc")
            End If
        End Set
    End Property

    Dim _pr1_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr2_exc() As System.Decimal
        Get
            Return _pr2_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            ' Same change test as pr1_exc. Each price level has its own field and notification
            ' name, so a change to one level is reported only for that level.
            If _pr2_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr2_exc = Value
                PropertyHasChanged("pr2_exc")
            End If
        End Set
    End Property

    Dim _pr2_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr3_exc() As System.Decimal
        Get
            Return _pr3_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr3_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr3_exc = Value
                PropertyHasChanged("pr3_exc")
            End If
        End Set
    End Property

    Dim _pr3_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr4_exc() As System.Decimal
        Get
            Return _pr4_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr4_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr4_exc = Value
                PropertyHasChanged("pr4_exc")
            End If
        End Set
    End Property

    Dim _pr4_exc As System.Decimal

    ''' <summary>
    ''' mu5 pairs with this level. In a Supplier List row with a cost of 6.00 and a PR5_EXC of 7.50,
    ''' the query gives mu5 = (7.5 - 6) / 6 * 100 = 25.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property pr5_exc() As System.Decimal
        Get
            Return _pr5_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr5_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr5_exc = Value
                PropertyHasChanged("pr5_exc")
            End If
        End Set
    End Property

    Dim _pr5_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr6_exc() As System.Decimal
        Get
            Return _pr6_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr6_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr6_exc = Value
                PropertyHasChanged("pr6_exc")
            End If
        End Set
    End Property

    Dim _pr6_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr7_exc() As System.Decimal
        Get
            Return _pr7_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr7_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr7_exc = Value
                PropertyHasChanged("pr7_exc")
            End If
        End Set
    End Property

    Dim _pr7_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr8_exc() As System.Decimal
        Get
            Return _pr8_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr8_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr8_exc = Value
                PropertyHasChanged("pr8_exc")
            End If
        End Set
    End Property

    Dim _pr8_exc As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property pr9_exc() As System.Decimal
        Get
            Return _pr9_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr9_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr9_exc = Value
                PropertyHasChanged("pr9_exc")
            End If
        End Set
    End Property

    Dim _pr9_exc As System.Decimal

    ''' <summary>
    ''' Level 10 is the last of the exc prices and the only one whose inc counterpart, pr10_inc, is
    ''' also carried. mu10 is computed from this value, not from pr10_inc.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property pr10_exc() As System.Decimal
        Get
            Return _pr10_exc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr10_exc <> Value Then
                changed = True
            End If

            If changed Then
                _pr10_exc = Value
                PropertyHasChanged("pr10_exc")
            End If
        End Set
    End Property

    Dim _pr10_exc As System.Decimal

    ''' <summary>
    ''' The only _inc price carried. No markup is computed from it, because every mu value uses the
    ''' _exc prices.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property pr10_inc() As System.Decimal
        Get
            ' Read, stored and serialised like the other prices, yet no other field in the row is
            ' derived from it.
            Return _pr10_inc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _pr10_inc <> Value Then
                changed = True
            End If

            If changed Then
                _pr10_inc = Value
                PropertyHasChanged("pr10_inc")
            End If
        End Set
    End Property

    Dim _pr10_inc As System.Decimal

    ''' <summary>
    ''' Supplier fields come from CRMASTER, matched on STMASTER.SUPPLIERNO, and are aliased as
    ''' supplier_nametrading and supplier_code.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property supplier_nametrading() As System.String
        Get
            ' Because the CRMASTER join is inner in all three branches, every loaded row had a
            ' matching supplier record. NAMETRADING itself can still be null, and then it loads as
            ' Nothing.
            Return _supplier_nametrading
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _supplier_nametrading IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not Value.Equals(_supplier_nametrading) Then
                    changed = True
                End If
            End If

            If changed Then
                ' The notification carries only the property name. The field is already
                ' overwritten at this point, so a handler that needs the previous trading name has
                ' to have kept it itself.
                _supplier_nametrading = Value
                PropertyHasChanged("supplier_nametrading")
            End If
        End Set
    End Property

    Dim _supplier_nametrading As System.String

    <DataMemberAttribute()> _
    Public Overridable Property supplier_code() As System.String
        Get
            ' From CRMASTER.CRCODE. All three branches join CRMASTER the same way, so the Supplier
            ' List, Last Purchase and Avg Cost rows of one item carry the same supplier code.
            Return _supplier_code
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _supplier_code IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not Value.Equals(_supplier_code) Then
                    changed = True
                End If
            End If

            If changed Then
                _supplier_code = Value
                PropertyHasChanged("supplier_code")
            End If
        End Set
    End Property

    Dim _supplier_code As System.String

    ''' <summary>
    ''' Cost of one sell unit under the basis named by costtype. Supplier List and Last Purchase
    ''' costs are scaled from the buying unit, while Avg Cost is AVECOPR times unit_quantity.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property cost() As System.Decimal
        Get
            ' Returned as loaded. This class holds neither the base cost fields nor the buying
            ' unit quantity, so it cannot recalculate cost, and setting cost leaves mu1 to mu10
            ' unchanged.
            Return _cost
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _cost <> Value Then
                changed = True
            End If

            If changed Then
                _cost = Value
                PropertyHasChanged("cost")
            End If
        End Set
    End Property

    Dim _cost As System.Decimal

    ''' <summary>
    ''' From the query this is one of 'Supplier List', 'Last Purchase' or 'Avg Cost'. It is what
    ''' keeps rows of different bases distinct under UNION.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property costtype() As System.String
        Get
            ' The basis label is only compared as text. The setter uses a case-sensitive Equals,
            ' and nothing here checks the value against the three labels the query produces, so a
            ' filter by basis has to use exactly the query's text, spaces and case included.
            Return _costtype
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _costtype IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not Value.Equals(_costtype) Then
                    changed = True
                End If
            End If

            If changed Then
                ' Changing costtype on a loaded row only relabels it; cost and the markups remain
                ' those of the basis the row was loaded under.
                _costtype = Value
                PropertyHasChanged("costtype")
            End If
        End Set
    End Property

    Dim _costtype As System.String

    ''' <summary>
    ''' Markup percent of pr1_exc over cost: (price - cost) / cost * 100. Example: a cost of 4.00
    ''' and a price of 5.00 give 25. It is relative to cost, not to price. The query returns 0 when
    ''' the base cost is 0, so a 0 here does not prove a zero markup. mu2 to mu10 follow the same
    ''' pattern for levels 2 to 10.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property mu1() As System.Decimal
        Get
            ' A markup of 100 means the price is twice the cost: cost 6.00 and price 12.00 give
            ' (12 - 6) / 6 * 100 = 100. A price of 0 over a positive cost gives -100, the lowest
            ' value a nonnegative price can reach.
            Return _mu1
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu1 <> Value Then
                changed = True
            End If

            If changed Then
                ' A handler on mu1 hears only about mu1. pr1_exc and cost raise their own
                ' notifications, and neither of them produces a new mu1.
                _mu1 = Value
                PropertyHasChanged("mu1")
            End If
        End Set
    End Property

    Dim _mu1 As System.Decimal

    ''' <summary>
    ''' mu2 is the markup of pr2_exc over the same cost as mu1. Within one row only the price
    ''' changes from one mu value to the next, so with a positive cost a higher price level shows a
    ''' higher markup.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property mu2() As System.Decimal
        Get
            Return _mu2
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu2 <> Value Then
                changed = True
            End If

            If changed Then
                _mu2 = Value
                PropertyHasChanged("mu2")
            End If
        End Set
    End Property

    Dim _mu2 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu3() As System.Decimal
        Get
            Return _mu3
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu3 <> Value Then
                changed = True
            End If

            If changed Then
                _mu3 = Value
                PropertyHasChanged("mu3")
            End If
        End Set
    End Property

    Dim _mu3 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu4() As System.Decimal
        Get
            Return _mu4
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu4 <> Value Then
                changed = True
            End If

            If changed Then
                _mu4 = Value
                PropertyHasChanged("mu4")
            End If
        End Set
    End Property

    Dim _mu4 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu5() As System.Decimal
        Get
            Return _mu5
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu5 <> Value Then
                changed = True
            End If

            If changed Then
                _mu5 = Value
                PropertyHasChanged("mu5")
            End If
        End Set
    End Property

    Dim _mu5 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu6() As System.Decimal
        Get
            Return _mu6
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu6 <> Value Then
                changed = True
            End If

            If changed Then
                _mu6 = Value
                PropertyHasChanged("mu6")
            End If
        End Set
    End Property

    Dim _mu6 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu7() As System.Decimal
        Get
            Return _mu7
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu7 <> Value Then
                changed = True
            End If

            If changed Then
                _mu7 = Value
                PropertyHasChanged("mu7")
            End If
        End Set
    End Property

    Dim _mu7 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu8() As System.Decimal
        Get
            Return _mu8
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu8 <> Value Then
                changed = True
            End If

            If changed Then
                _mu8 = Value
                PropertyHasChanged("mu8")
            End If
        End Set
    End Property

    Dim _mu8 As System.Decimal

    <DataMemberAttribute()> _
    Public Overridable Property mu9() As System.Decimal
        Get
            Return _mu9
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu9 <> Value Then
                changed = True
            End If

            If changed Then
                _mu9 = Value
                PropertyHasChanged("mu9")
            End If
        End Set
    End Property

    Dim _mu9 As System.Decimal

    ''' <summary>
    ''' In an Avg Cost row, AVECOPR 2.00 and a sell unit of 3 give a cost of 6.00, so a PR10_EXC of
    ''' 7.50 gives mu10 = (7.5 - 6) / 6 * 100 = 25. No buying unit enters this branch.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property mu10() As System.Decimal
        Get
            Return _mu10
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _mu10 <> Value Then
                changed = True
            End If

            If changed Then
                _mu10 = Value
                PropertyHasChanged("mu10")
            End If
        End Set
    End Property

    Dim _mu10 As System.Decimal

    ''' <summary>
    ''' Maps each field name to its CLR type. Keys must match the property names and the keys used
    ''' in _FromDictionary, _ToDictionary and _FromSQLReader. Dictionary.Add throws on a repeated
    ''' key. stockno and last_date_sold are the only value-type fields that keep a null. The Decimal
    ''' fields turn null into 0.
    ''' </summary>
    Private Shared Function _Fields() As Generic.Dictionary(Of String, System.Type)
        ' A new dictionary is built on every call, so a caller may change the result without
        ' affecting later calls.
        Dim dict As New Generic.Dictionary(Of String, System.Type)
        dict.Add("description1", GetType(System.String))
        dict.Add("stcode", GetType(System.String))
        ' The Nullable type is recorded rather than Int32, so a reader of this map can tell that
        ' stockno may hold no value.
        dict.Add("stockno", GetType(System.Nullable(Of System.Int32)))
        dict.Add("averagesales", GetType(System.Decimal))
        dict.Add("last_date_sold", GetType(System.Nullable(Of System.DateTime)))
        dict.Add("unit_name", GetType(System.String))
        ' Typed Decimal, so a fractional sell quantity such as 0.5 loads without truncation.
        dict.Add("unit_quantity", GetType(System.Decimal))
        dict.Add("pr1_exc", GetType(System.Decimal))
        dict.Add("pr2_exc", GetType(System.Decimal))
        dict.Add("pr3_exc", GetType(System.Decimal))
        dict.Add("pr4_exc", GetType(System.Decimal))
        dict.Add("pr5_exc", GetType(System.Decimal))
        dict.Add("pr6_exc", GetType(System.Decimal))
        dict.Add("pr7_exc", GetType(System.Decimal))
        dict.Add("pr8_exc", GetType(System.Decimal))
        dict.Add("pr9_exc", GetType(System.Decimal))
        dict.Add("pr10_exc", GetType(System.Decimal))
        dict.Add("pr10_inc", GetType(System.Decimal))
        dict.Add("supplier_nametrading", GetType(System.String))
        dict.Add("supplier_code", GetType(System.String))
        ' cost and mu1 to mu10 are listed as Decimal although the query computes them as float.
        ' The change of type happens when _FromSQLReader or _FromDictionary stores the value.
        dict.Add("cost", GetType(System.Decimal))
        dict.Add("costtype", GetType(System.String))
        dict.Add("mu1", GetType(System.Decimal))
        dict.Add("mu2", GetType(System.Decimal))
        dict.Add("mu3", GetType(System.Decimal))
        dict.Add("mu4", GetType(System.Decimal))
        dict.Add("mu5", GetType(System.Decimal))
        dict.Add("mu6", GetType(System.Decimal))
        dict.Add("mu7", GetType(System.Decimal))
        dict.Add("mu8", GetType(System.Decimal))
        dict.Add("mu9", GetType(System.Decimal))
        dict.Add("mu10", GetType(System.Decimal))
        ' The map holds 32 entries, one per DataMember property, added in the same order as the
        ' SELECT columns.
        Return dict
    End Function

    ''' <summary>
    ''' Loads fields from a name/value dictionary, such as one made by _ToDictionary. It writes the
    ''' backing fields directly, so no PropertyHasChanged is raised while loading. A missing key
    ''' leaves that field as it was. DBNull becomes Nothing, which is 0 for Decimal fields. The
    ''' Object values are converted at run time by VB rules, so a value that cannot convert to the
    ''' field type throws InvalidCastException, and fields assigned before it stay changed.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' obj is shared by every lookup. TryGetValue sets it to Nothing on a miss, and each
        ' assignment sits inside its If, so a value found under one key never leaks into the next
        ' field.
        Dim obj As Object = Nothing
        ' Keys are matched by the dictionary's own comparer, so with a default Dictionary the
        ' names must be exactly these lower-case ones. A key such as "Description1" would be
        ' skipped without error.
        If dict.TryGetValue("description1", obj) Then
            If obj Is DBNull.Value Then
                Me._description1 = Nothing
            Else
                ' A non-string value, such as a number, is converted to its text by VB conversion
                ' rather than rejected.
                Me._description1 = obj
            End If
        End If
        If dict.TryGetValue("stcode", obj) Then
            If obj Is DBNull.Value Then
                Me._stcode = Nothing
            Else
                ' Assigning an Object to a String field compiles only with Option Strict Off. The
                ' conversion is done at run time, so a wrong type fails here rather than at
                ' compile time.
                Me._stcode = obj
            End If
        End If

        Dim def_stockno As System.Nullable(Of System.Int32)
        If dict.TryGetValue("stockno", obj) Then
            If obj Is DBNull.Value Then
                Me._stockno = Nothing
            Else
                ' Nothing, as _ToDictionary writes for an empty stockno, is not DBNull and reaches
                ' this line, where it converts to an empty Nullable.
                Me._stockno = CType(obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("averagesales", obj) Then
            If obj Is DBNull.Value Then
                Me._averagesales = Nothing
            Else
                ' A boxed Double such as 24.9999999 converts to Decimal keeping its rounding, and
                ' a numeric String is parsed. A value beyond the Decimal range throws
                ' OverflowException.
                Me._averagesales = obj
            End If
        End If

        Dim def_last_date_sold As System.Nullable(Of System.DateTime)
        If dict.TryGetValue("last_date_sold", obj) Then
            If obj Is DBNull.Value Then
                Me._last_date_sold = Nothing
            Else
                ' Nothing from _ToDictionary reaches this line and converts to an empty Nullable,
                ' as for stockno.
                Me._last_date_sold = CType(obj, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("unit_name", obj) Then
            If obj Is DBNull.Value Then
                Me._unit_name = Nothing
            Else
                Me._unit_name = obj
            End If
        End If
        If dict.TryGetValue("unit_quantity", obj) Then
            If obj Is DBNull.Value Then
                Me._unit_quantity = Nothing
            Else
                Me._unit_quantity = obj
            End If
        End If
        If dict.TryGetValue("pr1_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr1_exc = Nothing
            Else
                ' Each price level is loaded on its own. A dictionary holding only pr1_exc updates
                ' that field and leaves pr2_exc to pr10_exc as they were, so a partial dictionary
                ' can leave one row mixing values from two sources.
                Me._pr1_exc = obj
            End If
        End If
        If dict.TryGetValue("pr2_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr2_exc = Nothing
            Else
                Me._pr2_exc = obj
            End If
        End If
        If dict.TryGetValue("pr3_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr3_exc = Nothing
            Else
                Me._pr3_exc = obj
            End If
        End If
        If dict.TryGetValue("pr4_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr4_exc = Nothing
            Else
                Me._pr4_exc = obj
            End If
        End If
        If dict.TryGetValue("pr5_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr5_exc = Nothing
            Else
                Me._pr5_exc = obj
            End If
        End If
        If dict.TryGetValue("pr6_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr6_exc = Nothing
            Else
                Me._pr6_exc = obj
            End If
        End If
        If dict.TryGetValue("pr7_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr7_exc = Nothing
            Else
                Me._pr7_exc = obj
            End If
        End If
        If dict.TryGetValue("pr8_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr8_exc = Nothing
            Else
                Me._pr8_exc = obj
            End If
        End If
        If dict.TryGetValue("pr9_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr9_exc = Nothing
            Else
                Me._pr9_exc = obj
            End If
        End If
        If dict.TryGetValue("pr10_exc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr10_exc = Nothing
            Else
                Me._pr10_exc = obj
            End If
        End If
        If dict.TryGetValue("pr10_inc", obj) Then
            If obj Is DBNull.Value Then
                Me._pr10_inc = Nothing
            Else
                Me._pr10_inc = obj
            End If
        End If
        If dict.TryGetValue("supplier_nametrading", obj) Then
            If obj Is DBNull.Value Then
                Me._supplier_nametrading = Nothing
            Else
                Me._supplier_nametrading = obj
            End If
        End If
        If dict.TryGetValue("supplier_code", obj) Then
            If obj Is DBNull.Value Then
                Me._supplier_code = Nothing
            Else
                Me._supplier_code = obj
            End If
        End If
        If dict.TryGetValue("cost", obj) Then
            If obj Is DBNull.Value Then
                Me._cost = Nothing
            Else
                ' Loading cost does not touch mu1 to mu10: a dictionary carrying only cost leaves
                ' the markups computed against the earlier cost.
                Me._cost = obj
            End If
        End If
        If dict.TryGetValue("costtype", obj) Then
            If obj Is DBNull.Value Then
                Me._costtype = Nothing
            Else
                ' Any text is accepted here; nothing limits costtype to the three labels the query
                ' produces.
                Me._costtype = obj
            End If
        End If
        If dict.TryGetValue("mu1", obj) Then
            If obj Is DBNull.Value Then
                Me._mu1 = Nothing
            Else
                Me._mu1 = obj
            End If
        End If
        If dict.TryGetValue("mu2", obj) Then
            If obj Is DBNull.Value Then
                Me._mu2 = Nothing
            Else
                Me._mu2 = obj
            End If
        End If
        If dict.TryGetValue("mu3", obj) Then
            If obj Is DBNull.Value Then
                Me._mu3 = Nothing
            Else
                Me._mu3 = obj
            End If
        End If
        If dict.TryGetValue("mu4", obj) Then
            If obj Is DBNull.Value Then
                Me._mu4 = Nothing
            Else
                Me._mu4 = obj
            End If
        End If
        If dict.TryGetValue("mu5", obj) Then
            If obj Is DBNull.Value Then
                Me._mu5 = Nothing
            Else
                Me._mu5 = obj
            End If
        End If
        If dict.TryGetValue("mu6", obj) Then
            If obj Is DBNull.Value Then
                Me._mu6 = Nothing
            Else
                Me._mu6 = obj
            End If
        End If
        If dict.TryGetValue("mu7", obj) Then
            If obj Is DBNull.Value Then
                Me._mu7 = Nothing
            Else
                Me._mu7 = obj
            End If
        End If
        If dict.TryGetValue("mu8", obj) Then
            If obj Is DBNull.Value Then
                Me._mu8 = Nothing
            Else
                Me._mu8 = obj
            End If
        End If
        If dict.TryGetValue("mu9", obj) Then
            If obj Is DBNull.Value Then
                Me._mu9 = Nothing
            Else
                Me._mu9 = obj
            End If
        End If
        If dict.TryGetValue("mu10", obj) Then
            If obj Is DBNull.Value Then
                Me._mu10 = Nothing
            Else
                ' mu10 is loaded last. If a conversion fails on any earlier key, mu10 still holds
                ' its value from before the call.
                Me._mu10 = obj
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every field into a new dictionary with the same keys that _FromDictionary reads, so
    ''' the two round-trip. Empty Nullable fields box to Nothing, not DBNull, and _FromDictionary
    ''' turns that back into an empty value. Dictionary.Add throws on a repeated key, so each key
    ''' must appear once.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
        ' Built fresh on each call and filled with the values held at that moment. The boxed
        ' numbers and the strings in it do not follow later edits to this object.
        Dim dict As New Generic.Dictionary(Of String, Object)
        dict.Add("description1", _description1)
        dict.Add("stcode", _stcode)
        ' A stockno with a value is boxed as a plain Int32, not as a Nullable, so consumers of the
        ' dictionary see either an Integer or Nothing.
        dict.Add("stockno", _stockno)
        ' Decimals box with their scale, so a value held as 1.50 comes back as 1.50 after a round
        ' trip through _FromDictionary.
        dict.Add("averagesales", _averagesales)
        dict.Add("last_date_sold", _last_date_sold)
        dict.Add("unit_name", _unit_name)
        dict.Add("unit_quantity", _unit_quantity)
        dict.Add("pr1_exc", _pr1_exc)
        dict.Add("pr2_exc", _pr2_exc)
        dict.Add("pr3_exc", _pr3_exc)
        dict.Add("pr4_exc", _pr4_exc)
        dict.Add("pr5_exc", _pr5_exc)
        dict.Add("pr6_exc", _pr6_exc)
        dict.Add("pr7_exc", _pr7_exc)
        dict.Add("pr8_exc", _pr8_exc)
        dict.Add("pr9_exc", _pr9_exc)
        dict.Add("pr10_exc", _pr10_exc)
        dict.Add("pr10_inc", _pr10_inc)
        dict.Add("supplier_nametrading", _supplier_nametrading)
        dict.Add("supplier_code", _supplier_code)
        ' cost is written as held, so a round trip through the dictionary keeps any float rounding
        ' picked up when the row was read.
        dict.Add("cost", _cost)
        dict.Add("costtype", _costtype)
        dict.Add("mu1", _mu1)
        dict.Add("mu2", _mu2)
        dict.Add("mu3", _mu3)
        dict.Add("mu4", _mu4)
        dict.Add("mu5", _mu5)
        dict.Add("mu6", _mu6)
        dict.Add("mu7", _mu7)
        dict.Add("mu8", _mu8)
        dict.Add("mu9", _mu9)
        dict.Add("mu10", _mu10)
        ' The result has 32 entries, matching _Fields key for key.
        Return dict
    End Function

    ''' <summary>
    ''' Reads one row by column position taken from colidx, keyed by the names below. A name not
    ''' found in colidx leaves that field unchanged, so renaming an alias in the SQL silently stops
    ''' that field from loading. The keys are lower case, while Firebird returns unquoted names and
    ''' aliases in upper case, so these lookups rely on colidx matching names regardless of case. A
    ''' null column sets Nothing, which is 0 for Decimal fields.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Generic.Dictionary(Of String, Integer))
        ' Starts at 0 only to give the variable a value. TryGetValue overwrites it on a hit, and
        ' on a miss the If skips the read, so column 0 is never read in place of a missing name.
        Dim idx_description1 As Integer = 0
        If colidx.TryGetValue("description1", idx_description1) Then
            ' IsDBNull is checked before the typed getter because GetString and the other Get
            ' methods are not meant for null columns. Each null then becomes Nothing in the field.
            If reader.IsDBNull(idx_description1) Then
                Me._description1 = Nothing
            Else
                ' The position comes from colidx and not from reader.GetOrdinal, so colidx has to
                ' have been built from the columns of this same reader.
                Me._description1 = reader.GetString(idx_description1)
            End If
        End If
        Dim idx_stcode As Integer = 0
        If colidx.TryGetValue("stcode", idx_stcode) Then
            If reader.IsDBNull(idx_stcode) Then
                Me._stcode = Nothing
            Else
                Me._stcode = reader.GetString(idx_stcode)
            End If
        End If
        Dim idx_stockno As Integer = 0
        If colidx.TryGetValue("stockno", idx_stockno) Then
            If reader.IsDBNull(idx_stockno) Then
                Me._stockno = Nothing
            Else
               ' GetInt32 expects STOCKNO to come back as a 32-bit integer. A provider that
               ' returns another type for it may throw InvalidCastException here.
               Me._stockno = reader.GetInt32(idx_stockno)
            End If
        End If
        Dim idx_averagesales As Integer = 0
        If colidx.TryGetValue("averagesales", idx_averagesales) Then
            If reader.IsDBNull(idx_averagesales) Then
                Me._averagesales = Nothing
            Else
                ' The query does no arithmetic on AVERAGESALES, so this is the column exactly as
                ' the provider returns it.
                Me._averagesales = reader.GetDecimal(idx_averagesales)
            End If
        End If
        Dim idx_last_date_sold As Integer = 0
        If colidx.TryGetValue("last_date_sold", idx_last_date_sold) Then
            If reader.IsDBNull(idx_last_date_sold) Then
                Me._last_date_sold = Nothing
            Else
               ' DATESOLD is taken as the provider returns it; no time zone or Kind adjustment is
               ' made here.
               Me._last_date_sold = reader.GetDateTime(idx_last_date_sold)
            End If
        End If
        Dim idx_unit_name As Integer = 0
        If colidx.TryGetValue("unit_name", idx_unit_name) Then
            If reader.IsDBNull(idx_unit_name) Then
                Me._unit_name = Nothing
            Else
                Me._unit_name = reader.GetString(idx_unit_name)
            End If
        End If
        Dim idx_unit_quantity As Integer = 0
        If colidx.TryGetValue("unit_quantity", idx_unit_quantity) Then
            If reader.IsDBNull(idx_unit_quantity) Then
                Me._unit_quantity = Nothing
            Else
                ' This is the sell unit's own quantity, the one the query multiplies into cost.
                ' The buying unit's quantity is used inside the query but never returned.
                Me._unit_quantity = reader.GetDecimal(idx_unit_quantity)
            End If
        End If
        Dim idx_pr1_exc As Integer = 0
        If colidx.TryGetValue("pr1_exc", idx_pr1_exc) Then
            If reader.IsDBNull(idx_pr1_exc) Then
                Me._pr1_exc = Nothing
            Else
                ' Prices are plain STOCK_UNIT_PRICE columns, unlike cost and the mu values, which
                ' are query expressions.
                Me._pr1_exc = reader.GetDecimal(idx_pr1_exc)
            End If
        End If
        Dim idx_pr2_exc As Integer = 0
        If colidx.TryGetValue("pr2_exc", idx_pr2_exc) Then
            If reader.IsDBNull(idx_pr2_exc) Then
                Me._pr2_exc = Nothing
            Else
                Me._pr2_exc = reader.GetDecimal(idx_pr2_exc)
            End If
        End If
        Dim idx_pr3_exc As Integer = 0
        If colidx.TryGetValue("pr3_exc", idx_pr3_exc) Then
            If reader.IsDBNull(idx_pr3_exc) Then
                Me._pr3_exc = Nothing
            Else
                Me._pr3_exc = reader.GetDecimal(idx_pr3_exc)
            End If
        End If
        Dim idx_pr4_exc As Integer = 0
        If colidx.TryGetValue("pr4_exc", idx_pr4_exc) Then
            If reader.IsDBNull(idx_pr4_exc) Then
                Me._pr4_exc = Nothing
            Else
                Me._pr4_exc = reader.GetDecimal(idx_pr4_exc)
            End If
        End If
        Dim idx_pr5_exc As Integer = 0
        If colidx.TryGetValue("pr5_exc", idx_pr5_exc) Then
            If reader.IsDBNull(idx_pr5_exc) Then
                Me._pr5_exc = Nothing
            Else
                Me._pr5_exc = reader.GetDecimal(idx_pr5_exc)
            End If
        End If
        Dim idx_pr6_exc As Integer = 0
        If colidx.TryGetValue("pr6_exc", idx_pr6_exc) Then
            If reader.IsDBNull(idx_pr6_exc) Then
                Me._pr6_exc = Nothing
            Else
                Me._pr6_exc = reader.GetDecimal(idx_pr6_exc)
            End If
        End If
        Dim idx_pr7_exc As Integer = 0
        If colidx.TryGetValue("pr7_exc", idx_pr7_exc) Then
            If reader.IsDBNull(idx_pr7_exc) Then
                Me._pr7_exc = Nothing
            Else
                Me._pr7_exc = reader.GetDecimal(idx_pr7_exc)
            End If
        End If
        Dim idx_pr8_exc As Integer = 0
        If colidx.TryGetValue("pr8_exc", idx_pr8_exc) Then
            If reader.IsDBNull(idx_pr8_exc) Then
                Me._pr8_exc = Nothing
            Else
                Me._pr8_exc = reader.GetDecimal(idx_pr8_exc)
            End If
        End If
        Dim idx_pr9_exc As Integer = 0
        If colidx.TryGetValue("pr9_exc", idx_pr9_exc) Then
            If reader.IsDBNull(idx_pr9_exc) Then
                Me._pr9_exc = Nothing
            Else
                Me._pr9_exc = reader.GetDecimal(idx_pr9_exc)
            End If
        End If
        Dim idx_pr10_exc As Integer = 0
        If colidx.TryGetValue("pr10_exc", idx_pr10_exc) Then
            If reader.IsDBNull(idx_pr10_exc) Then
                Me._pr10_exc = Nothing
            Else
                Me._pr10_exc = reader.GetDecimal(idx_pr10_exc)
            End If
        End If
        Dim idx_pr10_inc As Integer = 0
        If colidx.TryGetValue("pr10_inc", idx_pr10_inc) Then
            If reader.IsDBNull(idx_pr10_inc) Then
                Me._pr10_inc = Nothing
            Else
                ' PR10_INC is selected in all three branches like the other prices and is loaded
                ' the same way.
                Me._pr10_inc = reader.GetDecimal(idx_pr10_inc)
            End If
        End If
        Dim idx_supplier_nametrading As Integer = 0
        If colidx.TryGetValue("supplier_nametrading", idx_supplier_nametrading) Then
            If reader.IsDBNull(idx_supplier_nametrading) Then
                Me._supplier_nametrading = Nothing
            Else
                ' NAMETRADING arrives under the alias supplier_nametrading, so this lookup depends
                ' on the alias and not on the CRMASTER column name.
                Me._supplier_nametrading = reader.GetString(idx_supplier_nametrading)
            End If
        End If
        Dim idx_supplier_code As Integer = 0
        If colidx.TryGetValue("supplier_code", idx_supplier_code) Then
            If reader.IsDBNull(idx_supplier_code) Then
                Me._supplier_code = Nothing
            Else
                Me._supplier_code = reader.GetString(idx_supplier_code)
            End If
        End If
        ' cost and mu1 to mu10 are computed in double precision by the query, so they can carry
        ' binary rounding such as 24.9999999 where 25 is expected.
        Dim idx_cost As Integer = 0
        If colidx.TryGetValue("cost", idx_cost) Then
            ' A null cost, as produced when the base cost column is null, loads as 0, the same as
            ' a real zero cost.
            If reader.IsDBNull(idx_cost) Then
                Me._cost = Nothing
            Else
                ' cost is a float expression in the query but is read with GetDecimal, so the
                ' provider's conversion from double decides what value reaches the field.
                Me._cost = reader.GetDecimal(idx_cost)
            End If
        End If
        Dim idx_costtype As Integer = 0
        If colidx.TryGetValue("costtype", idx_costtype) Then
            If reader.IsDBNull(idx_costtype) Then
                Me._costtype = Nothing
            Else
                ' The SQL alias is written CostType, the only mixed-case alias in the query. The
                ' value is the literal of whichever branch produced the row.
                Me._costtype = reader.GetString(idx_costtype)
            End If
        End If
        ' A null markup, from a null base cost, loads as 0. That is indistinguishable from the 0
        ' the query returns for a zero base cost or from a true zero markup.
        Dim idx_mu1 As Integer = 0
        If colidx.TryGetValue("mu1", idx_mu1) Then
            If reader.IsDBNull(idx_mu1) Then
                Me._mu1 = Nothing
            Else
                Me._mu1 = reader.GetDecimal(idx_mu1)
            End If
        End If
        Dim idx_mu2 As Integer = 0
        If colidx.TryGetValue("mu2", idx_mu2) Then
            If reader.IsDBNull(idx_mu2) Then
                Me._mu2 = Nothing
            Else
                Me._mu2 = reader.GetDecimal(idx_mu2)
            End If
        End If
        Dim idx_mu3 As Integer = 0
        If colidx.TryGetValue("mu3", idx_mu3) Then
            If reader.IsDBNull(idx_mu3) Then
                Me._mu3 = Nothing
            Else
                Me._mu3 = reader.GetDecimal(idx_mu3)
            End If
        End If
        Dim idx_mu4 As Integer = 0
        If colidx.TryGetValue("mu4", idx_mu4) Then
            If reader.IsDBNull(idx_mu4) Then
                Me._mu4 = Nothing
            Else
                Me._mu4 = reader.GetDecimal(idx_mu4)
            End If
        End If
        Dim idx_mu5 As Integer = 0
        If colidx.TryGetValue("mu5", idx_mu5) Then
            If reader.IsDBNull(idx_mu5) Then
                Me._mu5 = Nothing
            Else
                Me._mu5 = reader.GetDecimal(idx_mu5)
            End If
        End If
        Dim idx_mu6 As Integer = 0
        If colidx.TryGetValue("mu6", idx_mu6) Then
            If reader.IsDBNull(idx_mu6) Then
                Me._mu6 = Nothing
            Else
                Me._mu6 = reader.GetDecimal(idx_mu6)
            End If
        End If
        Dim idx_mu7 As Integer = 0
        If colidx.TryGetValue("mu7", idx_mu7) Then
            If reader.IsDBNull(idx_mu7) Then
                Me._mu7 = Nothing
            Else
                Me._mu7 = reader.GetDecimal(idx_mu7)
            End If
        End If
        Dim idx_mu8 As Integer = 0
        If colidx.TryGetValue("mu8", idx_mu8) Then
            If reader.IsDBNull(idx_mu8) Then
                Me._mu8 = Nothing
            Else
                Me._mu8 = reader.GetDecimal(idx_mu8)
            End If
        End If
        Dim idx_mu9 As Integer = 0
        If colidx.TryGetValue("mu9", idx_mu9) Then
            If reader.IsDBNull(idx_mu9) Then
                Me._mu9 = Nothing
            Else
                Me._mu9 = reader.GetDecimal(idx_mu9)
            End If
        End If
        Dim idx_mu10 As Integer = 0
        If colidx.TryGetValue("mu10", idx_mu10) Then
            If reader.IsDBNull(idx_mu10) Then
                Me._mu10 = Nothing
            Else
                ' mu10 is the last column of each branch and the last field read here. The order
                ' of the reads does not matter, since each field uses its own index from colidx.
                Me._mu10 = reader.GetDecimal(idx_mu10)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fixed value, not derived from the SQL at run time, so editing the query text does not change
    ''' it. It is excluded from serialization.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            ' The same literal comes back on every read, and nothing in this class compares it
            ' with either SQL text.
            Return "567a08e0d3f385366236fa59869103efad0c9e43"
        End Get
    End Property

    ''' <summary>
    ''' No backing table. Rows come only from __SQL_Select_All.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No key: reads always return Nothing and the setter discards what it is given, since a UNION
    ''' row has no single key column.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' No key column name, to match __primarykey.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Three SELECTs are joined by UNION, one per cost basis, with identical column lists in the
    ''' same order. UNION pairs columns by position, so a column that is added or moved must be
    ''' changed in all three branches and in __SQL_Count_All as well. UNION also drops duplicate
    ''' rows. The differing CostType literal keeps the branches apart, but identical rows within one
    ''' branch collapse to a single row. Every join is inner, so an item with no STOCK_UNIT_PRICE
    ''' row or no CRMASTER supplier row is absent from all branches.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Supplier List and Last Purchase costs are per buying unit: the STOCK_UNIT_PRICE row
            ' whose priceno equals STMASTER.BUYING_UNITNO, joined as buyunit. So cost = base price
            ' * sell UNIT_QUANTITY / buying UNIT_QUANTITY. Example: a list price of 24.00 for a
            ' buying unit of 12 and a sell unit of 3 gives cost = 24 * 3 / 12 = 6.00, and a
            ' PR1_EXC of 9.00 then gives mu1 = (9 - 6) / 6 * 100 = 50. Avg Cost uses AVECOPR *
            ' sell UNIT_QUANTITY with no buying unit, so AVECOPR 2.00 with a sell unit of 3 also
            ' gives 6.00. Every term is cast to float before the arithmetic, so the ratio is not
            ' done in integer or scaled numeric arithmetic. The iif returns 0 when the base cost
            ' is 0, which keeps that case from dividing by zero. A null base cost makes the
            ' condition unknown, so the else branch runs and the markup comes out null. The Avg
            ' Cost branch has no buyunit join, so an item whose BUYING_UNITNO matches no price row
            ' still appears, but only under Avg Cost.
            Dim xe = <sql><![CDATA[SELECT    
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  STMASTER.STOCKNO,  
  STMASTER.AVERAGESALES,
  STMASTER.DATESOLD as last_date_sold,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC,
  STOCK_UNIT_PRICE.PR10_INC,        
  CRMASTER.NAMETRADING as supplier_nametrading,
  CRMASTER.CRCODE as supplier_code,
  (cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) as cost,
  'Supplier List' as CostType,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR1_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu1,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR2_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu2,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR3_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu3,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR4_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu4,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR5_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu5,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR6_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu6,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR7_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu7,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR8_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu8,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR9_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu9,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR10_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu10
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO 
  inner JOIN STOCK_UNIT_PRICE as buyunit ON buyunit.priceno = STMASTER.BUYING_UNITNO
  INNER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO  
UNION
SELECT
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,                   
  STMASTER.STOCKNO,                 
  STMASTER.AVERAGESALES,
  STMASTER.DATESOLD as last_date_sold,  
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,  
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC,        
  STOCK_UNIT_PRICE.PR10_INC,                                
  CRMASTER.NAMETRADING as supplier_nametrading,     
  CRMASTER.CRCODE as supplier_code,
  (cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) as cost,
  'Last Purchase' as CostType,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR1_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu1,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR2_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu2,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR3_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu3,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR4_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu4,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR5_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu5,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR6_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu6,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR7_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu7,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR8_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu8,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR9_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu9,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR10_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu10
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  inner JOIN STOCK_UNIT_PRICE as buyunit ON buyunit.priceno = STMASTER.BUYING_UNITNO
  INNER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
UNION
SELECT
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,                             
  STMASTER.STOCKNO,          
  STMASTER.AVERAGESALES,
  STMASTER.DATESOLD as last_date_sold,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC,                    
  STOCK_UNIT_PRICE.PR10_INC,         
  CRMASTER.NAMETRADING as supplier_nametrading,   
  CRMASTER.CRCODE as supplier_code,
  (cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) as cost,
  'Avg Cost' as CostType,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR1_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu1,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR2_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu2,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR3_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu3,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR4_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu4,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR5_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu5,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR6_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu6,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR7_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu7,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR8_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu8,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR9_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu9,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR10_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu10
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  INNER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO  ]]></sql>
            ' The CDATA section keeps the SQL literal, so characters such as < or & need no XML
            ' escaping. Value returns the text with its line breaks.
            Return xe.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts exactly the UNION in __SQL_Select_All, wrapped as a derived table so the count is
    ''' taken after duplicate removal. The two SQL texts are separate copies, so a change to one
    ''' must be made to the other, or the count will not match the rows returned.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The UNION sits inside FROM ( ... ), so count(*) counts rows after UNION has dropped
            ' duplicates. Example: 10 items with 2 sell units each give 3 * 10 * 2 = 60 rows when
            ' each join matches exactly once and no rows repeat. An item that matches no buying
            ' unit adds only its Avg Cost rows.
            Dim xe = <sql><![CDATA[SELECT count(*) FROM (SELECT    
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  STMASTER.STOCKNO,  
  STMASTER.AVERAGESALES,
  STMASTER.DATESOLD as last_date_sold,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC,
  STOCK_UNIT_PRICE.PR10_INC,        
  CRMASTER.NAMETRADING as supplier_nametrading,
  CRMASTER.CRCODE as supplier_code,
  (cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) as cost,
  'Supplier List' as CostType,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR1_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu1,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR2_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu2,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR3_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu3,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR4_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu4,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR5_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu5,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR6_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu6,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR7_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu7,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR8_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu8,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR9_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu9,
  iif(STMASTER.SUPPLISTPRICE=0,0,(STOCK_UNIT_PRICE.PR10_EXC-(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.SUPPLISTPRICE as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu10
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO 
  inner JOIN STOCK_UNIT_PRICE as buyunit ON buyunit.priceno = STMASTER.BUYING_UNITNO
  INNER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO  
UNION
SELECT
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,                   
  STMASTER.STOCKNO,                 
  STMASTER.AVERAGESALES,
  STMASTER.DATESOLD as last_date_sold,  
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,  
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC,        
  STOCK_UNIT_PRICE.PR10_INC,                                
  CRMASTER.NAMETRADING as supplier_nametrading,     
  CRMASTER.CRCODE as supplier_code,
  (cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) as cost,
  'Last Purchase' as CostType,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR1_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu1,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR2_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu2,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR3_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu3,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR4_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu4,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR5_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu5,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR6_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu6,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR7_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu7,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR8_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu8,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR9_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu9,
  iif(STMASTER.LAST_PURCHASE_COST=0,0,(STOCK_UNIT_PRICE.PR10_EXC-(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)))/(cast(STMASTER.LAST_PURCHASE_COST as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)/cast(buyunit.UNIT_QUANTITY as float)) *100) as mu10
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  inner JOIN STOCK_UNIT_PRICE as buyunit ON buyunit.priceno = STMASTER.BUYING_UNITNO
  INNER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
UNION
SELECT
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,                             
  STMASTER.STOCKNO,          
  STMASTER.AVERAGESALES,
  STMASTER.DATESOLD as last_date_sold,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_UNIT_PRICE.PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC,                    
  STOCK_UNIT_PRICE.PR10_INC,         
  CRMASTER.NAMETRADING as supplier_nametrading,   
  CRMASTER.CRCODE as supplier_code,
  (cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) as cost,
  'Avg Cost' as CostType,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR1_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu1,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR2_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu2,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR3_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu3,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR4_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu4,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR5_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu5,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR6_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu6,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR7_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu7,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR8_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu8,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR9_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu9,
  iif(STMASTER.AVECOPR=0,0,(STOCK_UNIT_PRICE.PR10_EXC-(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)))/(cast(STMASTER.AVECOPR as float)*cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as float)) *100) as mu10
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  INNER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO  )]]></sql>
            ' The closing parenthesis at the end of the CDATA text closes the derived table opened
            ' after FROM, so text appended or trimmed there breaks the statement.
            Return xe.Value
        End Get
    End Property

End Class
End Namespace
