' Carries one row of a Firebird query that lists every unit-price row together with its product,
' bin location, stock group, supplier, supplier list price, stock quantities and purchase dates.
' __SQL_Select_All gives the row query, and __SQL_Count_All gives the same query wrapped in a
' count. _FromSQLReader takes a reader on such a row plus a map from column names to ordinals.
' _ToDictionary and _FromDictionary move the same values out and back in under lower-case names,
' and _Fields lists those names with their types. A column name, a _Fields key, a dictionary key
' and a backing field must all match, because each method looks names up on its own and silently
' skips any it cannot find.
Namespace Queries
''' <summary>
''' One row of the bulk price edit query. __table and __primarykey return Nothing, so it is bound to
''' no table and has no key. It is filled from a data reader or a dictionary, and both paths write
''' the backing fields directly. Only the property setters raise PropertyHasChanged, once per real
''' change.
''' </summary>
Public Class stock_bulkpriceedit
    Inherits DDBaseGeneric(Of stock_bulkpriceedit)

    ''' <summary>
    ''' The Boolean and Decimal fields cannot hold a missing value. A NULL column or DBNull entry
    ''' leaves them False or 0, the same as a real false or zero. Only the String, Integer? and
    ''' Date? fields can tell a missing value from a set one.
    ''' </summary>
    Private _stcode As String
    ''' <summary>
    ''' _description1, _barcode and the flags down to _is_trade_in come from stmaster columns named
    ''' in the select list. When a price row's STOCKNO has no stmaster match, the strings load as
    ''' Nothing and the flags load as False together.
    ''' </summary>
    Private _description1 As String
    Private _barcode As String
    Private _isactive As Boolean
    Private _use_group_pricing As Boolean
    ''' <summary>
    ''' _vatnosales is the only stmaster column in this group held as Integer?, so a missing
    ''' stmaster row shows here as Nothing rather than as a number.
    ''' </summary>
    Private _vatnosales As Integer?
    Private _serviceitem As Boolean
    Private _nsiitem As Boolean
    Private _bom As Boolean
    Private _is_discount As Boolean
    Private _is_trade_in As Boolean
    ''' <summary>
    ''' _bin_description, _stock_group and _supplier_nametrading are read under select-list aliases
    ''' of lookup tables joined through stmaster. Each one is Nothing on its own when only its
    ''' lookup row is absent.
    ''' </summary>
    Private _bin_description As String
    Private _stock_group As String
    Private _supplier_nametrading As String
    ''' <summary>
    ''' _list_price and _list_date share one STOCK_SUPPLIER row. When that row is missing,
    ''' _list_price reads 0 while _list_date stays Nothing, so only the date shows that no list
    ''' price was found.
    ''' </summary>
    Private _list_price As Decimal
    Private _list_date As Date?
    ''' <summary>
    ''' Each field from _priceno to _special_while_stocklasts needs a STOCK_UNIT_PRICE column of the
    ''' same name. Other columns that table returns are ignored, and a name it lacks leaves the
    ''' field at its default.
    ''' </summary>
    Private _priceno As Integer?
    Private _inc_or_exc As String
    ''' <summary>
    ''' The markups are ordered by name as text, so _markup10 follows _markup1. _Fields, both
    ''' dictionary methods and the reader method keep the same order.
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
    ''' Each price tier has an _exc field and an _inc field, filled from two separate columns. After
    ''' any edit, the two can disagree with each other and with the tier's markup.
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
    ''' _pricetype and the _special_ fields come from the same unit-price row. _special_begin and
    ''' _special_end are Date?, so a NULL bound loads as Nothing rather than a default date.
    ''' </summary>
    Private _pricetype As String
    Private _special_begin As Date?
    Private _special_end As Date?
    Private _special_exc As Decimal
    Private _special_inc As Decimal
    Private _stockno As Integer?
    Private _unit_name As String
    Private _unit_quantity As Decimal
    Private _is_stockholding As Boolean
    Private _purorder_rounding As Decimal
    Private _visible_sales As Boolean
    Private _fixed_surcharge_incl As Decimal
    Private _special_while_stocklasts As Boolean
    ''' <summary>
    ''' _instock and _stock_available are stmaster quantities held as Decimal, so fractional stock
    ''' such as 2.5 is kept exactly.
    ''' </summary>
    Private _instock As Decimal
    Private _stock_available As Decimal
    ''' <summary>
    ''' Each purchase date is paired with a day count. The counts are Integer?, so the query can
    ''' leave a count empty while its date is still set.
    ''' </summary>
    Private _date_first_bought As Date?
    Private _dayssincefirstpurchase As Integer?
    Private _date_last_bought As Date?
    Private _dayssincebought As Integer?

    ''' <summary>
    ''' This member, the other key and table members and the SQL text stay out of data-contract
    ''' serialization. Only the DataMember properties are serialized.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()>
    Public ReadOnly Property __qhash() As String
        Get
            ' A fixed literal; editing the SQL below does not change it.
            Return "e504d56c8cb66945eb5ec7acfc9ee954b4632d62"
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' The record reads from a query over several joined tables, not from one table.
            Return Nothing
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            ' Always Nothing, and the setter below discards its value, so a key assigned to this
            ' record is lost.
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty column name, which matches __primarykey: there is no key column to look up.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' From stmaster.stcode; Nothing when the price row's stock number has no stmaster row.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property stcode() As String
        Get
            Return _stcode
        End Get
        Set(ByVal value As String)
            ' A change is raised only when the value really differs. Nothing and an empty string
            ' count as different, and String.Equals is ordinal and case-sensitive, so going from
            ' "ab" to "AB" raises a change.
            Dim changed As Boolean = False
            ' Testing with Is keeps a Nothing value away from value.Equals, which would throw
            ' NullReferenceException on a Nothing receiver. Nothing assigned over Nothing ends
            ' here with no change.
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stcode) Then
                changed = True
            End If
            If changed Then
                ' The field is stored before PropertyHasChanged is called, so anything that call
                ' triggers reads the new value.
                _stcode = value
                ' The property name is passed as a string literal. If the property is renamed and
                ' this literal is not edited, the change is reported under the old name.
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.DESCRIPTION1, and Nothing when the price row has no stmaster match. An empty
    ''' description read from the database stays an empty string, which the setter treats as
    ''' different from Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property description1() As String
        Get
            Return _description1
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description1) Then
                changed = True
            End If
            If changed Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.barcode. The setter compares the text exactly and trims nothing, so going from
    ''' "123 " to "123" counts as a change.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property barcode() As String
        Get
            Return _barcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _barcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_barcode) Then
                changed = True
            End If
            If changed Then
                _barcode = value
                PropertyHasChanged("barcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.ISACTIVE. A price row whose product is missing from stmaster reads False here,
    ''' and that cannot be told apart from an inactive product.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property isactive() As Boolean
        Get
            Return _isactive
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            ' Assigning the current value does nothing; only a real flip is stored and raises a
            ' change.
            If _isactive <> value Then
                changed = True
            End If
            If changed Then
                _isactive = value
                PropertyHasChanged("isactive")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.USE_GROUP_PRICING. No getter or setter of the price or markup fields in this
    ''' class reads it; the flag is carried only as data.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property use_group_pricing() As Boolean
        Get
            Return _use_group_pricing
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _use_group_pricing <> value Then
                changed = True
            End If
            If changed Then
                _use_group_pricing = value
                PropertyHasChanged("use_group_pricing")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.vatnosales. Example: a loaded 2 that is set to 2 again raises no change, while
    ''' setting it to Nothing afterwards raises one.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property vatnosales() As Integer?
        Get
            Return _vatnosales
        End Get
        Set(ByVal value As Integer?)
            ' Setting Nothing raises a change only when a value was held. Setting a value compares
            ' it with Equals, which is false against a missing value, so going from Nothing to 0
            ' counts as a change.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _vatnosales.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_vatnosales) Then
                changed = True
            End If
            If changed Then
                _vatnosales = value
                PropertyHasChanged("vatnosales")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.SERVICEITEM. The reader fills it through GetBoolean, so the data provider must
    ''' be able to read the column as a Boolean.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property serviceitem() As Boolean
        Get
            Return _serviceitem
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _serviceitem <> value Then
                changed = True
            End If
            If changed Then
                _serviceitem = value
                PropertyHasChanged("serviceitem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.NSIITEM. Loading writes the field directly, so a record loaded with True and
    ''' then set to True raises no change at any point.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property nsiitem() As Boolean
        Get
            Return _nsiitem
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _nsiitem <> value Then
                changed = True
            End If
            If changed Then
                _nsiitem = value
                PropertyHasChanged("nsiitem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.BOM. Setting it to False on a record whose stmaster row was missing raises no
    ''' change, because the load already left it False.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property bom() As Boolean
        Get
            Return _bom
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _bom <> value Then
                changed = True
            End If
            If changed Then
                _bom = value
                PropertyHasChanged("bom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.IS_DISCOUNT. It is carried only as data; no price field in this class reads
    ''' it.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property is_discount() As Boolean
        Get
            Return _is_discount
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_discount <> value Then
                changed = True
            End If
            If changed Then
                _is_discount = value
                PropertyHasChanged("is_discount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.IS_TRADE_IN, the last stmaster flag in the select list. The quantities and the
    ''' last-bought date further down also come from stmaster.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property is_trade_in() As Boolean
        Get
            Return _is_trade_in
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_trade_in <> value Then
                changed = True
            End If
            If changed Then
                _is_trade_in = value
                PropertyHasChanged("is_trade_in")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STBINLOCATIONS.DESCRIPTION, matched by stmaster.BIN against GROUPNO. Nothing when the
    ''' product has no bin or no bin row matches.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property bin_description() As String
        Get
            Return _bin_description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _bin_description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_bin_description) Then
                changed = True
            End If
            If changed Then
                _bin_description = value
                PropertyHasChanged("bin_description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stgroups.DISPLAY_TEXT, matched by stmaster.GROUPNO. Nothing when no group row matches.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property stock_group() As String
        Get
            Return _stock_group
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stock_group IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stock_group) Then
                changed = True
            End If
            If changed Then
                _stock_group = value
                PropertyHasChanged("stock_group")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The trading name of the creditor in stmaster.SUPPLIERNO. When that creditor row is missing,
    ''' list_price and list_date are empty too, since STOCK_SUPPLIER is joined through it.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property supplier_nametrading() As String
        Get
            Return _supplier_nametrading
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _supplier_nametrading IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_nametrading) Then
                changed = True
            End If
            If changed Then
                _supplier_nametrading = value
                PropertyHasChanged("supplier_nametrading")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from the STOCK_SUPPLIER row for this product and its stmaster supplier only; list
    ''' prices held for other suppliers are not loaded.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property list_price() As Decimal
        Get
            Return _list_price
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Decimal <> compares by value, so 1.0 and 1.00 are equal. Assigning 1.00 over 1.0
            ' raises no change and the field keeps its old scale. The same holds for every Decimal
            ' setter here.
            If _list_price <> value Then
                changed = True
            End If
            If changed Then
                _list_price = value
                PropertyHasChanged("list_price")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From the same STOCK_SUPPLIER row as list_price, so it is Nothing whenever that row is
    ''' absent.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property list_date() As Date?
        Get
            Return _list_date
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _list_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_list_date) Then
                changed = True
            End If
            If changed Then
                _list_date = value
                PropertyHasChanged("list_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not named in the select list, so it can only come from STOCK_UNIT_PRICE.*. The same holds
    ''' for every field from here through special_while_stocklasts.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property priceno() As Integer?
        Get
            Return _priceno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _priceno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_priceno) Then
                changed = True
            End If
            If changed Then
                _priceno = value
                PropertyHasChanged("priceno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from STOCK_UNIT_PRICE by column name. No getter or setter of the pr fields reads it, so
    ''' it does not decide which of a tier's two amounts this class uses.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property inc_or_exc() As String
        Get
            Return _inc_or_exc
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _inc_or_exc IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_inc_or_exc) Then
                changed = True
            End If
            If changed Then
                _inc_or_exc = value
                PropertyHasChanged("inc_or_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class ties markup1 to pr1_exc, pr1_inc or list_price. Each setter changes
    ''' only its own field, so an edit to one leaves the others as they were until the caller sets
    ''' them too.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup1() As Decimal
        Get
            Return _markup1
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup1 <> value Then
                changed = True
            End If
            If changed Then
                _markup1 = value
                PropertyHasChanged("markup1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared between markup1 and markup2 to follow the sorted order used throughout. Order has
    ''' no effect on lookups.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup10() As Decimal
        Get
            Return _markup10
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup10 <> value Then
                changed = True
            End If
            If changed Then
                _markup10 = value
                PropertyHasChanged("markup10")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the STOCK_UNIT_PRICE column of this name. A NULL there and a stored 0 both give
    ''' 0, so assigning 0 afterwards raises no change in either case.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup2() As Decimal
        Get
            Return _markup2
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup2 <> value Then
                changed = True
            End If
            If changed Then
                _markup2 = value
                PropertyHasChanged("markup2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Independent of pr3_exc and pr3_inc. Setting markup3 from 25 to 30 leaves both prices as they
    ''' were loaded until they are assigned too.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup3() As Decimal
        Get
            Return _markup3
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup3 <> value Then
                changed = True
            End If
            If changed Then
                _markup3 = value
                PropertyHasChanged("markup3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter sets no range, so a negative markup such as -5 is stored and reported like any
    ''' other value.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup4() As Decimal
        Get
            Return _markup4
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup4 <> value Then
                changed = True
            End If
            If changed Then
                _markup4 = value
                PropertyHasChanged("markup4")
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetDecimal and CType both yield a Decimal, so the loaded value is stored without passing
    ''' through a Double.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup5() As Decimal
        Get
            Return _markup5
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup5 <> value Then
                changed = True
            End If
            If changed Then
                _markup5 = value
                PropertyHasChanged("markup5")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only an assignment through this property reports a change. _FromSQLReader and
    ''' _FromDictionary write _markup6 silently.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup6() As Decimal
        Get
            Return _markup6
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup6 <> value Then
                changed = True
            End If
            If changed Then
                _markup6 = value
                PropertyHasChanged("markup6")
            End If
        End Set
    End Property

    ''' <summary>
    ''' _ToDictionary exports this as a boxed Decimal under the key markup7, and _FromDictionary
    ''' reads it back with CType to Decimal.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup7() As Decimal
        Get
            Return _markup7
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup7 <> value Then
                changed = True
            End If
            If changed Then
                _markup7 = value
                PropertyHasChanged("markup7")
            End If
        End Set
    End Property

    ''' <summary>
    ''' When markup8 is absent from a dictionary passed to _FromDictionary, the field keeps its
    ''' current value rather than going back to 0.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup8() As Decimal
        Get
            Return _markup8
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup8 <> value Then
                changed = True
            End If
            If changed Then
                _markup8 = value
                PropertyHasChanged("markup8")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared Overridable like every property here, so a derived class may replace this getter
    ''' and setter. The load methods still write _markup9 directly and bypass any override.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property markup9() As Decimal
        Get
            Return _markup9
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _markup9 <> value Then
                changed = True
            End If
            If changed Then
                _markup9 = value
                PropertyHasChanged("markup9")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The pr10 pair comes before pr1 because "pr10_" sorts before "pr1_" when '0' is compared with
    ''' '_'. Every lookup is by name, so this order affects nothing else.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr10_exc() As Decimal
        Get
            Return _pr10_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr10_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr10_exc = value
                PropertyHasChanged("pr10_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held apart from pr10_exc. Setting pr10_exc to 100 leaves pr10_inc at its loaded amount.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr10_inc() As Decimal
        Get
            Return _pr10_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr10_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr10_inc = value
                PropertyHasChanged("pr10_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From the STOCK_UNIT_PRICE column of the same name. A NULL there reads as 0, which the setter
    ''' cannot tell from a real zero price.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr1_exc() As Decimal
        Get
            Return _pr1_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr1_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr1_exc = value
                PropertyHasChanged("pr1_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter does not read inc_or_exc, so assigning pr1_inc changes only this field whatever
    ''' that column holds.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr1_inc() As Decimal
        Get
            Return _pr1_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr1_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr1_inc = value
                PropertyHasChanged("pr1_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raises a change named only pr2_exc. pr2_inc is not reported as changed, even though the two
    ''' describe the same tier.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr2_exc() As Decimal
        Get
            Return _pr2_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr2_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr2_exc = value
                PropertyHasChanged("pr2_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning the same amount twice raises at most one change, because the second assignment
    ''' finds the field already equal.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr2_inc() As Decimal
        Get
            Return _pr2_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr2_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr2_inc = value
                PropertyHasChanged("pr2_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The reader loads this with GetDecimal after an IsDBNull check, so a NULL column never
    ''' reaches GetDecimal.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr3_exc() As Decimal
        Get
            Return _pr3_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr3_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr3_exc = value
                PropertyHasChanged("pr3_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A dictionary entry for pr3_inc given as a boxed Double such as 49.95 is turned into a
    ''' Decimal by CType when loaded.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr3_inc() As Decimal
        Get
            Return _pr3_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr3_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr3_inc = value
                PropertyHasChanged("pr3_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STOCK_UNIT_PRICE by name. Once loaded, it changes only through this setter or through a
    ''' fresh load.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr4_exc() As Decimal
        Get
            Return _pr4_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr4_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr4_exc = value
                PropertyHasChanged("pr4_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Independent of pr4_exc. A caller that edits one of the pair sees a change raised only for
    ''' the one assigned.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr4_inc() As Decimal
        Get
            Return _pr4_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr4_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr4_inc = value
                PropertyHasChanged("pr4_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter has no lower bound, so a negative price is stored and reported like any other.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr5_exc() As Decimal
        Get
            Return _pr5_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr5_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr5_exc = value
                PropertyHasChanged("pr5_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exported by _ToDictionary under the key pr5_inc, so a dictionary round trip puts it back in
    ''' the same field.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr5_inc() As Decimal
        Get
            Return _pr5_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr5_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr5_inc = value
                PropertyHasChanged("pr5_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A DBNull entry for pr6_exc in _FromDictionary sets the field to 0, the same as a NULL column
    ''' in the reader.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr6_exc() As Decimal
        Get
            Return _pr6_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr6_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr6_exc = value
                PropertyHasChanged("pr6_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every tier amount, a derived class may override this property, but loads still write
    ''' _pr6_inc directly.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr6_inc() As Decimal
        Get
            Return _pr6_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr6_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr6_inc = value
                PropertyHasChanged("pr6_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from the column of this name in STOCK_UNIT_PRICE.*; the select list names it nowhere
    ''' else.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr7_exc() As Decimal
        Get
            Return _pr7_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr7_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr7_exc = value
                PropertyHasChanged("pr7_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Independent of pr7_exc and markup7; none of the three setters touches the other two.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr7_inc() As Decimal
        Get
            Return _pr7_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr7_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr7_inc = value
                PropertyHasChanged("pr7_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' An assignment equal in value to the loaded amount raises no change, whatever the number of
    ''' decimal places written.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr8_exc() As Decimal
        Get
            Return _pr8_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr8_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr8_exc = value
                PropertyHasChanged("pr8_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loaded silently by both load paths; only assignment through this setter reports pr8_inc.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr8_inc() As Decimal
        Get
            Return _pr8_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr8_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr8_inc = value
                PropertyHasChanged("pr8_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STOCK_UNIT_PRICE by name, and 0 when that column is NULL.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr9_exc() As Decimal
        Get
            Return _pr9_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr9_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr9_exc = value
                PropertyHasChanged("pr9_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last tier amount in sorted order, and the last of the twenty tier fields in every method
    ''' of this class.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pr9_inc() As Decimal
        Get
            Return _pr9_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _pr9_inc <> value Then
                changed = True
            End If
            If changed Then
                _pr9_inc = value
                PropertyHasChanged("pr9_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STOCK_UNIT_PRICE by name. It is stored as text with no trimming, so "A" and "A " are
    ''' different values and switching between them raises a change.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property pricetype() As String
        Get
            Return _pricetype
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _pricetype IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_pricetype) Then
                changed = True
            End If
            If changed Then
                _pricetype = value
                PropertyHasChanged("pricetype")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable Date equality compares only the ticks, not DateTimeKind, so setting the same ticks
    ''' marked Utc instead of Local raises no change. A different time of day does count as a
    ''' change.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property special_begin() As Date?
        Get
            Return _special_begin
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _special_begin.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_special_begin) Then
                changed = True
            End If
            If changed Then
                _special_begin = value
                PropertyHasChanged("special_begin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Neither this setter nor the special_begin setter checks that the end lies after the begin.
    ''' Any pair of dates, or either one empty, is stored as given.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property special_end() As Date?
        Get
            Return _special_end
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _special_end.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_special_end) Then
                changed = True
            End If
            If changed Then
                _special_end = value
                PropertyHasChanged("special_end")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held apart from special_inc. Setting one does not recompute the other, and neither is
    ''' checked against special_begin or special_end here.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property special_exc() As Decimal
        Get
            Return _special_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _special_exc <> value Then
                changed = True
            End If
            If changed Then
                _special_exc = value
                PropertyHasChanged("special_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changes independently of special_exc, the same exc/inc split that the ten price tiers use.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property special_inc() As Decimal
        Get
            Return _special_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _special_inc <> value Then
                changed = True
            End If
            If changed Then
                _special_inc = value
                PropertyHasChanged("special_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from STOCK_UNIT_PRICE.*, the driving table, so it is set even when no stmaster row
    ''' matches and stcode is Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property stockno() As Integer?
        Get
            Return _stockno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _stockno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stockno) Then
                changed = True
            End If
            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each price row carries its own unit name, so a product with several unit rows yields records
    ''' that share stcode and stockno but differ here.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property unit_name() As String
        Get
            Return _unit_name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _unit_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unit_name) Then
                changed = True
            End If
            If changed Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal, so a unit quantity such as 0.5 is held exactly. A NULL column loads as 0.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property unit_quantity() As Decimal
        Get
            Return _unit_quantity
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _unit_quantity <> value Then
                changed = True
            End If
            If changed Then
                _unit_quantity = value
                PropertyHasChanged("unit_quantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from STOCK_UNIT_PRICE rather than stmaster, so two unit rows of one product can carry
    ''' different values.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property is_stockholding() As Boolean
        Get
            Return _is_stockholding
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_stockholding <> value Then
                changed = True
            End If
            If changed Then
                _is_stockholding = value
                PropertyHasChanged("is_stockholding")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. No setter here rounds prices or quantities with it.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property purorder_rounding() As Decimal
        Get
            Return _purorder_rounding
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _purorder_rounding <> value Then
                changed = True
            End If
            If changed Then
                _purorder_rounding = value
                PropertyHasChanged("purorder_rounding")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STOCK_UNIT_PRICE. A NULL column reads as False through both load paths.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property visible_sales() As Boolean
        Get
            Return _visible_sales
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _visible_sales <> value Then
                changed = True
            End If
            If changed Then
                _visible_sales = value
                PropertyHasChanged("visible_sales")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Decimal amount from STOCK_UNIT_PRICE. No pr field in this class adds it or subtracts it.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property fixed_surcharge_incl() As Decimal
        Get
            Return _fixed_surcharge_incl
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _fixed_surcharge_incl <> value Then
                changed = True
            End If
            If changed Then
                _fixed_surcharge_incl = value
                PropertyHasChanged("fixed_surcharge_incl")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of instock and stock_available. Nothing in this class clears the
    ''' special when stock reaches 0.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property special_while_stocklasts() As Boolean
        Get
            Return _special_while_stocklasts
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _special_while_stocklasts <> value Then
                changed = True
            End If
            If changed Then
                _special_while_stocklasts = value
                PropertyHasChanged("special_while_stocklasts")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.INSTOCK; 0 when no stmaster row matches, since a Decimal cannot be empty.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property instock() As Decimal
        Get
            Return _instock
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _instock <> value Then
                changed = True
            End If
            If changed Then
                _instock = value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stmaster.STOCK_AVAILABLE; loads as 0 under the same conditions as instock.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property stock_available() As Decimal
        Get
            Return _stock_available
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _stock_available <> value Then
                changed = True
            End If
            If changed Then
                _stock_available = value
                PropertyHasChanged("stock_available")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The earliest ARRIVED_DATE over all goods received for the stock number. It may be a year-1
    ''' date, which the query keeps here while dayssincefirstpurchase is Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property date_first_bought() As Date?
        Get
            Return _date_first_bought
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _date_first_bought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_date_first_bought) Then
                changed = True
            End If
            If changed Then
                _date_first_bought = value
                PropertyHasChanged("date_first_bought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Days from date_first_bought to the server's TODAY, as worked out by the query when the row
    ''' was read. Example: first received ten days ago gives 10. Nothing here recomputes it, so a
    ''' record kept past midnight still holds the old count.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property dayssincefirstpurchase() As Integer?
        Get
            Return _dayssincefirstpurchase
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dayssincefirstpurchase.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dayssincefirstpurchase) Then
                changed = True
            End If
            If changed Then
                _dayssincefirstpurchase = value
                PropertyHasChanged("dayssincefirstpurchase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.DATEBOUGHT. A year-1 value is kept as it is, unlike the day count.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property date_last_bought() As Date?
        Get
            Return _date_last_bought
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _date_last_bought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_date_last_bought) Then
                changed = True
            End If
            If changed Then
                _date_last_bought = value
                PropertyHasChanged("date_last_bought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Days from date_last_bought to the server's TODAY at the time the row was read. Example: a
    ''' DATEBOUGHT of yesterday gives 1, and one dated tomorrow gives -1, since the subtraction is
    ''' not clamped.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property dayssincebought() As Integer?
        Get
            Return _dayssincebought
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dayssincebought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dayssincebought) Then
                changed = True
            End If
            If changed Then
                _dayssincebought = value
                PropertyHasChanged("dayssincebought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the name of each of the 67 fields to its type; 67 is only the starting capacity. Names
    ''' are lower case and must match the keys used by _FromDictionary, _ToDictionary and
    ''' _FromSQLReader. Integer? and Date? mark the values that may be missing.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' A new dictionary is built on every call, so a caller that alters the result affects no
        ' other caller. It uses the default comparer, so lookups in it are ordinal and
        ' case-sensitive.
        Return New Dictionary(Of String, Type)(67) From { _
            {"stcode", GetType(String)}, _
            {"description1", GetType(String)}, _
            {"barcode", GetType(String)}, _
            {"isactive", GetType(Boolean)}, _
            {"use_group_pricing", GetType(Boolean)}, _
            {"vatnosales", GetType(Integer?)}, _
            {"serviceitem", GetType(Boolean)}, _
            {"nsiitem", GetType(Boolean)}, _
            {"bom", GetType(Boolean)}, _
            {"is_discount", GetType(Boolean)}, _
            {"is_trade_in", GetType(Boolean)}, _
            {"bin_description", GetType(String)}, _
            {"stock_group", GetType(String)}, _
            {"supplier_nametrading", GetType(String)}, _
            {"list_price", GetType(Decimal)}, _
            {"list_date", GetType(Date?)}, _
            {"priceno", GetType(Integer?)}, _
            {"inc_or_exc", GetType(String)}, _
            {"markup1", GetType(Decimal)}, _
            {"markup10", GetType(Decimal)}, _
            {"markup2", GetType(Decimal)}, _
            {"markup3", GetType(Decimal)}, _
            {"markup4", GetType(Decimal)}, _
            {"markup5", GetType(Decimal)}, _
            {"markup6", GetType(Decimal)}, _
            {"markup7", GetType(Decimal)}, _
            {"markup8", GetType(Decimal)}, _
            {"markup9", GetType(Decimal)}, _
            {"pr10_exc", GetType(Decimal)}, _
            {"pr10_inc", GetType(Decimal)}, _
            {"pr1_exc", GetType(Decimal)}, _
            {"pr1_inc", GetType(Decimal)}, _
            {"pr2_exc", GetType(Decimal)}, _
            {"pr2_inc", GetType(Decimal)}, _
            {"pr3_exc", GetType(Decimal)}, _
            {"pr3_inc", GetType(Decimal)}, _
            {"pr4_exc", GetType(Decimal)}, _
            {"pr4_inc", GetType(Decimal)}, _
            {"pr5_exc", GetType(Decimal)}, _
            {"pr5_inc", GetType(Decimal)}, _
            {"pr6_exc", GetType(Decimal)}, _
            {"pr6_inc", GetType(Decimal)}, _
            {"pr7_exc", GetType(Decimal)}, _
            {"pr7_inc", GetType(Decimal)}, _
            {"pr8_exc", GetType(Decimal)}, _
            {"pr8_inc", GetType(Decimal)}, _
            {"pr9_exc", GetType(Decimal)}, _
            {"pr9_inc", GetType(Decimal)}, _
            {"pricetype", GetType(String)}, _
            {"special_begin", GetType(Date?)}, _
            {"special_end", GetType(Date?)}, _
            {"special_exc", GetType(Decimal)}, _
            {"special_inc", GetType(Decimal)}, _
            {"stockno", GetType(Integer?)}, _
            {"unit_name", GetType(String)}, _
            {"unit_quantity", GetType(Decimal)}, _
            {"is_stockholding", GetType(Boolean)}, _
            {"purorder_rounding", GetType(Decimal)}, _
            {"visible_sales", GetType(Boolean)}, _
            {"fixed_surcharge_incl", GetType(Decimal)}, _
            {"special_while_stocklasts", GetType(Boolean)}, _
            {"instock", GetType(Decimal)}, _
            {"stock_available", GetType(Decimal)}, _
            {"date_first_bought", GetType(Date?)}, _
            {"dayssincefirstpurchase", GetType(Integer?)}, _
            {"date_last_bought", GetType(Date?)}, _
            {"dayssincebought", GetType(Integer?)} _
        }
    End Function

    ''' <summary>
    ''' Copies entries straight into the backing fields, bypassing the setters, so no change is
    ''' raised. A key that is absent leaves its field as it was, so a dictionary with only some keys
    ''' updates only those fields. Keys are looked up in lower case as written; with the default
    ''' comparer an entry named STCODE is ignored. Both DBNull and a null entry end up as Nothing,
    ''' which is False or 0 for the Boolean and Decimal fields. A value CType cannot convert throws
    ''' InvalidCastException, and fields set before it keep their new values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' o is reused for every key. TryGetValue overwrites it on each call, and a miss skips the
        ' branch, so a value is never carried from one key into the next field.
        Dim o As Object = Nothing

        ' A dict of Nothing throws NullReferenceException here, before any field has changed.
        If dict.TryGetValue("stcode", o) Then
            If o Is DBNull.Value Then
                _stcode = Nothing
            Else
                ' CType to String also converts non-string values: a boxed Integer 42 becomes "42"
                ' rather than throwing.
                _stcode = CType(o, String)
            End If
        End If

        If dict.TryGetValue("description1", o) Then
            If o Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CType(o, String)
            End If
        End If

        If dict.TryGetValue("barcode", o) Then
            If o Is DBNull.Value Then
                _barcode = Nothing
            Else
                _barcode = CType(o, String)
            End If
        End If

        If dict.TryGetValue("isactive", o) Then
            If o Is DBNull.Value Then
                _isactive = Nothing
            Else
                ' CType to Boolean accepts numbers too: a boxed 1 becomes True and a boxed 0
                ' becomes False.
                _isactive = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("use_group_pricing", o) Then
            If o Is DBNull.Value Then
                _use_group_pricing = Nothing
            Else
                _use_group_pricing = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("vatnosales", o) Then
            If o Is DBNull.Value Then
                ' Unlike the Boolean fields above, Integer? keeps DBNull as no value.
                _vatnosales = Nothing
            Else
                ' A boxed Integer 7 becomes a held 7. An entry that is Nothing rather than DBNull
                ' also ends up with no value.
                _vatnosales = CType(o, Integer?)
            End If
        End If

        If dict.TryGetValue("serviceitem", o) Then
            If o Is DBNull.Value Then
                _serviceitem = Nothing
            Else
                _serviceitem = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("nsiitem", o) Then
            If o Is DBNull.Value Then
                _nsiitem = Nothing
            Else
                _nsiitem = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("bom", o) Then
            If o Is DBNull.Value Then
                _bom = Nothing
            Else
                _bom = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("is_discount", o) Then
            If o Is DBNull.Value Then
                _is_discount = Nothing
            Else
                _is_discount = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("is_trade_in", o) Then
            If o Is DBNull.Value Then
                _is_trade_in = Nothing
            Else
                _is_trade_in = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("bin_description", o) Then
            If o Is DBNull.Value Then
                _bin_description = Nothing
            Else
                ' Read under the alias key bin_description, not under STBINLOCATIONS' own column
                ' name.
                _bin_description = CType(o, String)
            End If
        End If

        If dict.TryGetValue("stock_group", o) Then
            If o Is DBNull.Value Then
                _stock_group = Nothing
            Else
                _stock_group = CType(o, String)
            End If
        End If

        If dict.TryGetValue("supplier_nametrading", o) Then
            If o Is DBNull.Value Then
                _supplier_nametrading = Nothing
            Else
                ' The key is the alias supplier_nametrading, the same name _ToDictionary writes.
                _supplier_nametrading = CType(o, String)
            End If
        End If

        If dict.TryGetValue("list_price", o) Then
            If o Is DBNull.Value Then
                ' A NULL list price, as when the product has no STOCK_SUPPLIER row for its
                ' supplier, loads as 0.
                _list_price = Nothing
            Else
                ' A boxed Double such as 12.5 becomes 12.5 as a Decimal. A Double beyond Decimal's
                ' range makes CType throw OverflowException, with earlier fields already written.
                _list_price = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("list_date", o) Then
            If o Is DBNull.Value Then
                _list_date = Nothing
            Else
                ' A boxed DateTime converts straight into the Date? field; the time of day it
                ' carries is kept.
                _list_date = CType(o, Date?)
            End If
        End If

        If dict.TryGetValue("priceno", o) Then
            If o Is DBNull.Value Then
                _priceno = Nothing
            Else
                ' Loaded without notification; a later assignment of the same number through
                ' priceno raises no change.
                _priceno = CType(o, Integer?)
            End If
        End If

        If dict.TryGetValue("inc_or_exc", o) Then
            If o Is DBNull.Value Then
                _inc_or_exc = Nothing
            Else
                _inc_or_exc = CType(o, String)
            End If
        End If

        If dict.TryGetValue("markup1", o) Then
            If o Is DBNull.Value Then
                _markup1 = Nothing
            Else
                ' Written without touching _pr1_exc or _pr1_inc, so a dictionary holding only
                ' markup1 leaves both prices as they were.
                _markup1 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup10", o) Then
            If o Is DBNull.Value Then
                _markup10 = Nothing
            Else
                _markup10 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup2", o) Then
            If o Is DBNull.Value Then
                _markup2 = Nothing
            Else
                _markup2 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup3", o) Then
            If o Is DBNull.Value Then
                _markup3 = Nothing
            Else
                _markup3 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup4", o) Then
            If o Is DBNull.Value Then
                _markup4 = Nothing
            Else
                _markup4 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup5", o) Then
            If o Is DBNull.Value Then
                _markup5 = Nothing
            Else
                _markup5 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup6", o) Then
            If o Is DBNull.Value Then
                _markup6 = Nothing
            Else
                _markup6 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup7", o) Then
            If o Is DBNull.Value Then
                _markup7 = Nothing
            Else
                _markup7 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup8", o) Then
            If o Is DBNull.Value Then
                _markup8 = Nothing
            Else
                _markup8 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("markup9", o) Then
            If o Is DBNull.Value Then
                _markup9 = Nothing
            Else
                _markup9 = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr10_exc", o) Then
            If o Is DBNull.Value Then
                _pr10_exc = Nothing
            Else
                _pr10_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr10_inc", o) Then
            If o Is DBNull.Value Then
                _pr10_inc = Nothing
            Else
                _pr10_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr1_exc", o) Then
            If o Is DBNull.Value Then
                _pr1_exc = Nothing
            Else
                _pr1_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr1_inc", o) Then
            If o Is DBNull.Value Then
                _pr1_inc = Nothing
            Else
                _pr1_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr2_exc", o) Then
            If o Is DBNull.Value Then
                _pr2_exc = Nothing
            Else
                _pr2_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr2_inc", o) Then
            If o Is DBNull.Value Then
                _pr2_inc = Nothing
            Else
                _pr2_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr3_exc", o) Then
            If o Is DBNull.Value Then
                _pr3_exc = Nothing
            Else
                _pr3_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr3_inc", o) Then
            If o Is DBNull.Value Then
                _pr3_inc = Nothing
            Else
                _pr3_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr4_exc", o) Then
            If o Is DBNull.Value Then
                _pr4_exc = Nothing
            Else
                _pr4_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr4_inc", o) Then
            If o Is DBNull.Value Then
                _pr4_inc = Nothing
            Else
                _pr4_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr5_exc", o) Then
            If o Is DBNull.Value Then
                _pr5_exc = Nothing
            Else
                _pr5_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr5_inc", o) Then
            If o Is DBNull.Value Then
                _pr5_inc = Nothing
            Else
                _pr5_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr6_exc", o) Then
            If o Is DBNull.Value Then
                _pr6_exc = Nothing
            Else
                _pr6_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr6_inc", o) Then
            If o Is DBNull.Value Then
                _pr6_inc = Nothing
            Else
                _pr6_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr7_exc", o) Then
            If o Is DBNull.Value Then
                _pr7_exc = Nothing
            Else
                _pr7_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr7_inc", o) Then
            If o Is DBNull.Value Then
                _pr7_inc = Nothing
            Else
                _pr7_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr8_exc", o) Then
            If o Is DBNull.Value Then
                _pr8_exc = Nothing
            Else
                _pr8_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr8_inc", o) Then
            If o Is DBNull.Value Then
                _pr8_inc = Nothing
            Else
                _pr8_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr9_exc", o) Then
            If o Is DBNull.Value Then
                _pr9_exc = Nothing
            Else
                _pr9_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pr9_inc", o) Then
            If o Is DBNull.Value Then
                _pr9_inc = Nothing
            Else
                _pr9_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("pricetype", o) Then
            If o Is DBNull.Value Then
                _pricetype = Nothing
            Else
                _pricetype = CType(o, String)
            End If
        End If

        If dict.TryGetValue("special_begin", o) Then
            If o Is DBNull.Value Then
                _special_begin = Nothing
            Else
                ' Both special dates are loaded separately; a dictionary holding only
                ' special_begin leaves special_end unchanged.
                _special_begin = CType(o, Date?)
            End If
        End If

        If dict.TryGetValue("special_end", o) Then
            If o Is DBNull.Value Then
                _special_end = Nothing
            Else
                _special_end = CType(o, Date?)
            End If
        End If

        If dict.TryGetValue("special_exc", o) Then
            If o Is DBNull.Value Then
                _special_exc = Nothing
            Else
                _special_exc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("special_inc", o) Then
            If o Is DBNull.Value Then
                _special_inc = Nothing
            Else
                _special_inc = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("stockno", o) Then
            If o Is DBNull.Value Then
                _stockno = Nothing
            Else
                ' Overwritten like any other field. The record keeps no key, so loading a
                ' dictionary for another stock number into it is not detected.
                _stockno = CType(o, Integer?)
            End If
        End If

        If dict.TryGetValue("unit_name", o) Then
            If o Is DBNull.Value Then
                _unit_name = Nothing
            Else
                _unit_name = CType(o, String)
            End If
        End If

        If dict.TryGetValue("unit_quantity", o) Then
            If o Is DBNull.Value Then
                _unit_quantity = Nothing
            Else
                _unit_quantity = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("is_stockholding", o) Then
            If o Is DBNull.Value Then
                _is_stockholding = Nothing
            Else
                _is_stockholding = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("purorder_rounding", o) Then
            If o Is DBNull.Value Then
                _purorder_rounding = Nothing
            Else
                _purorder_rounding = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("visible_sales", o) Then
            If o Is DBNull.Value Then
                _visible_sales = Nothing
            Else
                _visible_sales = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("fixed_surcharge_incl", o) Then
            If o Is DBNull.Value Then
                _fixed_surcharge_incl = Nothing
            Else
                _fixed_surcharge_incl = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("special_while_stocklasts", o) Then
            If o Is DBNull.Value Then
                _special_while_stocklasts = Nothing
            Else
                _special_while_stocklasts = CType(o, Boolean)
            End If
        End If

        If dict.TryGetValue("instock", o) Then
            If o Is DBNull.Value Then
                _instock = Nothing
            Else
                _instock = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("stock_available", o) Then
            If o Is DBNull.Value Then
                _stock_available = Nothing
            Else
                _stock_available = CType(o, Decimal)
            End If
        End If

        If dict.TryGetValue("date_first_bought", o) Then
            If o Is DBNull.Value Then
                _date_first_bought = Nothing
            Else
                ' date_first_bought and its day count are separate keys, so a dictionary can load
                ' one without the other.
                _date_first_bought = CType(o, Date?)
            End If
        End If

        If dict.TryGetValue("dayssincefirstpurchase", o) Then
            If o Is DBNull.Value Then
                _dayssincefirstpurchase = Nothing
            Else
                ' Taken as given. The dictionary path does not recompute the count from
                ' date_first_bought, so the two can disagree after a load.
                _dayssincefirstpurchase = CType(o, Integer?)
            End If
        End If

        If dict.TryGetValue("date_last_bought", o) Then
            If o Is DBNull.Value Then
                _date_last_bought = Nothing
            Else
                _date_last_bought = CType(o, Date?)
            End If
        End If

        If dict.TryGetValue("dayssincebought", o) Then
            If o Is DBNull.Value Then
                _dayssincebought = Nothing
            Else
                ' The last key read. A failure in any earlier CType leaves this field untouched.
                _dayssincebought = CType(o, Integer?)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exports every field under the same lower-case keys that _FromDictionary reads, so the result
    ''' can be fed back in. An Integer? or Date? with no value boxes to Nothing, not DBNull, and
    ''' _FromDictionary turns either into Nothing, so the round trip keeps them empty. Boolean and
    ''' Decimal fields always export a value, so a column that was NULL comes back as False or 0.
    ''' The 67 is only the starting capacity.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Each call builds a new dictionary holding boxed copies and immutable strings, so editing
        ' the result leaves this record unchanged unless it is passed back through
        ' _FromDictionary.
        Dim __dict As New System.Collections.Generic.Dictionary(Of String, Object)(67) From { _
            {"stcode", _stcode}, _
            {"description1", _description1}, _
            {"barcode", _barcode}, _
            {"isactive", _isactive}, _
            {"use_group_pricing", _use_group_pricing}, _
            {"vatnosales", _vatnosales}, _
            {"serviceitem", _serviceitem}, _
            {"nsiitem", _nsiitem}, _
            {"bom", _bom}, _
            {"is_discount", _is_discount}, _
            {"is_trade_in", _is_trade_in}, _
            {"bin_description", _bin_description}, _
            {"stock_group", _stock_group}, _
            {"supplier_nametrading", _supplier_nametrading}, _
            {"list_price", _list_price}, _
            {"list_date", _list_date}, _
            {"priceno", _priceno}, _
            {"inc_or_exc", _inc_or_exc}, _
            {"markup1", _markup1}, _
            {"markup10", _markup10}, _
            {"markup2", _markup2}, _
            {"markup3", _markup3}, _
            {"markup4", _markup4}, _
            {"markup5", _markup5}, _
            {"markup6", _markup6}, _
            {"markup7", _markup7}, _
            {"markup8", _markup8}, _
            {"markup9", _markup9}, _
            {"pr10_exc", _pr10_exc}, _
            {"pr10_inc", _pr10_inc}, _
            {"pr1_exc", _pr1_exc}, _
            {"pr1_inc", _pr1_inc}, _
            {"pr2_exc", _pr2_exc}, _
            {"pr2_inc", _pr2_inc}, _
            {"pr3_exc", _pr3_exc}, _
            {"pr3_inc", _pr3_inc}, _
            {"pr4_exc", _pr4_exc}, _
            {"pr4_inc", _pr4_inc}, _
            {"pr5_exc", _pr5_exc}, _
            {"pr5_inc", _pr5_inc}, _
            {"pr6_exc", _pr6_exc}, _
            {"pr6_inc", _pr6_inc}, _
            {"pr7_exc", _pr7_exc}, _
            {"pr7_inc", _pr7_inc}, _
            {"pr8_exc", _pr8_exc}, _
            {"pr8_inc", _pr8_inc}, _
            {"pr9_exc", _pr9_exc}, _
            {"pr9_inc", _pr9_inc}, _
            {"pricetype", _pricetype}, _
            {"special_begin", _special_begin}, _
            {"special_end", _special_end}, _
            {"special_exc", _special_exc}, _
            {"special_inc", _special_inc}, _
            {"stockno", _stockno}, _
            {"unit_name", _unit_name}, _
            {"unit_quantity", _unit_quantity}, _
            {"is_stockholding", _is_stockholding}, _
            {"purorder_rounding", _purorder_rounding}, _
            {"visible_sales", _visible_sales}, _
            {"fixed_surcharge_incl", _fixed_surcharge_incl}, _
            {"special_while_stocklasts", _special_while_stocklasts}, _
            {"instock", _instock}, _
            {"stock_available", _stock_available}, _
            {"date_first_bought", _date_first_bought}, _
            {"dayssincefirstpurchase", _dayssincefirstpurchase}, _
            {"date_last_bought", _date_last_bought}, _
            {"dayssincebought", _dayssincebought} _
        }
        ' Every field is present on every call, so the dictionary always has the same 67 keys,
        ' whatever the load left empty.
        Return __dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A name it does not hold leaves that field as it
    ''' was, so a query without a column yields the default rather than an error. Firebird returns
    ''' unquoted names in upper case, so colidx must be keyed in lower case or compare without
    ''' regard to case for these lookups to match. Fields are written directly, so no change is
    ''' raised. If a getter cannot read a column's type it throws, and fields read before it keep
    ''' their new values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' i is reused for every column. TryGetValue resets it on a miss, but the branch is
        ' skipped, so a stale ordinal is never read.
        Dim i As Integer = 0

        ' A colidx or reader of Nothing throws NullReferenceException here, before any field
        ' changes.
        If colidx.TryGetValue("stcode", i) Then
            ' IsDBNull is checked first, since GetInt32, GetDecimal and GetBoolean return plain
            ' values and cannot report a NULL.
            If reader.IsDBNull(i) Then
                _stcode = Nothing
            Else
                ' GetString returns the text as the provider gives it; no trimming is applied
                ' here.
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

        If colidx.TryGetValue("barcode", i) Then
            If reader.IsDBNull(i) Then
                _barcode = Nothing
            Else
                _barcode = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("isactive", i) Then
            If reader.IsDBNull(i) Then
                ' Matches the dictionary path: a NULL flag reads as False.
                _isactive = Nothing
            Else
                ' GetBoolean is called only after the NULL test, so it sees only columns that hold
                ' a value.
                _isactive = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("use_group_pricing", i) Then
            If reader.IsDBNull(i) Then
                _use_group_pricing = Nothing
            Else
                _use_group_pricing = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("vatnosales", i) Then
            If reader.IsDBNull(i) Then
                _vatnosales = Nothing
            Else
                ' The Integer from GetInt32 widens into Integer?, giving a held value.
                _vatnosales = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("serviceitem", i) Then
            If reader.IsDBNull(i) Then
                _serviceitem = Nothing
            Else
                _serviceitem = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("nsiitem", i) Then
            If reader.IsDBNull(i) Then
                _nsiitem = Nothing
            Else
                _nsiitem = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("bom", i) Then
            If reader.IsDBNull(i) Then
                _bom = Nothing
            Else
                _bom = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("is_discount", i) Then
            If reader.IsDBNull(i) Then
                _is_discount = Nothing
            Else
                _is_discount = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("is_trade_in", i) Then
            If reader.IsDBNull(i) Then
                _is_trade_in = Nothing
            Else
                _is_trade_in = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("bin_description", i) Then
            If reader.IsDBNull(i) Then
                _bin_description = Nothing
            Else
                ' The alias bin_description is the column name the query returns, not
                ' STBINLOCATIONS' own DESCRIPTION.
                _bin_description = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("stock_group", i) Then
            If reader.IsDBNull(i) Then
                _stock_group = Nothing
            Else
                ' Read under the alias stock_group rather than the stgroups column name
                ' DISPLAY_TEXT.
                _stock_group = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("supplier_nametrading", i) Then
            If reader.IsDBNull(i) Then
                _supplier_nametrading = Nothing
            Else
                ' Read under the alias supplier_nametrading rather than the CRMASTER column name
                ' NAMETRADING.
                _supplier_nametrading = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("list_price", i) Then
            If reader.IsDBNull(i) Then
                _list_price = Nothing
            Else
                ' LIST_PRICE is selected under its own name, so the lower-case key matches it only
                ' through the name handling described above.
                _list_price = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("list_date", i) Then
            If reader.IsDBNull(i) Then
                _list_date = Nothing
            Else
                ' GetDateTime yields a plain DateTime, which widens into the Date? field.
                _list_date = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("priceno", i) Then
            If reader.IsDBNull(i) Then
                _priceno = Nothing
            Else
                ' From STOCK_UNIT_PRICE.*, so this column exists only if that table defines
                ' PRICENO.
                _priceno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("inc_or_exc", i) Then
            If reader.IsDBNull(i) Then
                _inc_or_exc = Nothing
            Else
                _inc_or_exc = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("markup1", i) Then
            If reader.IsDBNull(i) Then
                _markup1 = Nothing
            Else
                ' markup1 and the other tier fields are read in the same sorted order as they are
                ' declared; reading order matters only when a getter throws partway.
                _markup1 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup10", i) Then
            If reader.IsDBNull(i) Then
                _markup10 = Nothing
            Else
                _markup10 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup2", i) Then
            If reader.IsDBNull(i) Then
                _markup2 = Nothing
            Else
                _markup2 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup3", i) Then
            If reader.IsDBNull(i) Then
                _markup3 = Nothing
            Else
                _markup3 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup4", i) Then
            If reader.IsDBNull(i) Then
                _markup4 = Nothing
            Else
                _markup4 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup5", i) Then
            If reader.IsDBNull(i) Then
                _markup5 = Nothing
            Else
                _markup5 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup6", i) Then
            If reader.IsDBNull(i) Then
                _markup6 = Nothing
            Else
                _markup6 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup7", i) Then
            If reader.IsDBNull(i) Then
                _markup7 = Nothing
            Else
                _markup7 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup8", i) Then
            If reader.IsDBNull(i) Then
                _markup8 = Nothing
            Else
                _markup8 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("markup9", i) Then
            If reader.IsDBNull(i) Then
                _markup9 = Nothing
            Else
                _markup9 = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr10_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr10_exc = Nothing
            Else
                ' The pr10 pair is read before pr1, in the same sorted order used by the other
                ' methods.
                _pr10_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr10_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr10_inc = Nothing
            Else
                _pr10_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr1_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr1_exc = Nothing
            Else
                _pr1_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr1_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr1_inc = Nothing
            Else
                _pr1_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr2_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr2_exc = Nothing
            Else
                _pr2_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr2_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr2_inc = Nothing
            Else
                _pr2_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr3_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr3_exc = Nothing
            Else
                _pr3_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr3_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr3_inc = Nothing
            Else
                _pr3_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr4_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr4_exc = Nothing
            Else
                _pr4_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr4_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr4_inc = Nothing
            Else
                _pr4_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr5_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr5_exc = Nothing
            Else
                _pr5_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr5_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr5_inc = Nothing
            Else
                _pr5_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr6_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr6_exc = Nothing
            Else
                _pr6_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr6_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr6_inc = Nothing
            Else
                _pr6_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr7_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr7_exc = Nothing
            Else
                _pr7_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr7_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr7_inc = Nothing
            Else
                _pr7_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr8_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr8_exc = Nothing
            Else
                _pr8_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr8_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr8_inc = Nothing
            Else
                _pr8_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr9_exc", i) Then
            If reader.IsDBNull(i) Then
                _pr9_exc = Nothing
            Else
                _pr9_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pr9_inc", i) Then
            If reader.IsDBNull(i) Then
                _pr9_inc = Nothing
            Else
                _pr9_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("pricetype", i) Then
            If reader.IsDBNull(i) Then
                _pricetype = Nothing
            Else
                _pricetype = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("special_begin", i) Then
            If reader.IsDBNull(i) Then
                _special_begin = Nothing
            Else
                ' special_begin and special_end each get their own NULL test, so one can be empty
                ' while the other holds a date.
                _special_begin = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("special_end", i) Then
            If reader.IsDBNull(i) Then
                _special_end = Nothing
            Else
                _special_end = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("special_exc", i) Then
            If reader.IsDBNull(i) Then
                _special_exc = Nothing
            Else
                _special_exc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("special_inc", i) Then
            If reader.IsDBNull(i) Then
                _special_inc = Nothing
            Else
                _special_inc = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                ' Read from the unit-price row itself, so it is filled even when every
                ' stmaster-based field above came back empty.
                _stockno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("unit_name", i) Then
            If reader.IsDBNull(i) Then
                _unit_name = Nothing
            Else
                _unit_name = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("unit_quantity", i) Then
            If reader.IsDBNull(i) Then
                _unit_quantity = Nothing
            Else
                _unit_quantity = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("is_stockholding", i) Then
            If reader.IsDBNull(i) Then
                _is_stockholding = Nothing
            Else
                _is_stockholding = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("purorder_rounding", i) Then
            If reader.IsDBNull(i) Then
                _purorder_rounding = Nothing
            Else
                _purorder_rounding = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("visible_sales", i) Then
            If reader.IsDBNull(i) Then
                _visible_sales = Nothing
            Else
                _visible_sales = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("fixed_surcharge_incl", i) Then
            If reader.IsDBNull(i) Then
                _fixed_surcharge_incl = Nothing
            Else
                _fixed_surcharge_incl = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("special_while_stocklasts", i) Then
            If reader.IsDBNull(i) Then
                _special_while_stocklasts = Nothing
            Else
                _special_while_stocklasts = reader.GetBoolean(i)
            End If
        End If

        If colidx.TryGetValue("instock", i) Then
            If reader.IsDBNull(i) Then
                _instock = Nothing
            Else
                _instock = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("stock_available", i) Then
            If reader.IsDBNull(i) Then
                _stock_available = Nothing
            Else
                _stock_available = reader.GetDecimal(i)
            End If
        End If

        If colidx.TryGetValue("date_first_bought", i) Then
            If reader.IsDBNull(i) Then
                _date_first_bought = Nothing
            Else
                ' The CTE's minimum ARRIVED_DATE, or NULL when the product has no goods-received
                ' lines or no stmaster row.
                _date_first_bought = reader.GetDateTime(i)
            End If
        End If

        ' Nothing here covers two cases: no goods were ever received, or the first receipt lies in
        ' year 1. The query's iif makes no distinction between them.
        If colidx.TryGetValue("dayssincefirstpurchase", i) Then
            If reader.IsDBNull(i) Then
                _dayssincefirstpurchase = Nothing
            Else
                ' The value is the server's date difference; GetInt32 needs the provider to return
                ' it as a type it can read as an integer.
                _dayssincefirstpurchase = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("date_last_bought", i) Then
            If reader.IsDBNull(i) Then
                _date_last_bought = Nothing
            Else
                ' Read under the alias date_last_bought, which the query gives to
                ' STMASTER.DATEBOUGHT.
                _date_last_bought = reader.GetDateTime(i)
            End If
        End If

        ' Nothing when stmaster.DATEBOUGHT is NULL or lies in year 1. In the year-1 case
        ' date_last_bought still holds that date.
        If colidx.TryGetValue("dayssincebought", i) Then
            If reader.IsDBNull(i) Then
                _dayssincebought = Nothing
            Else
                ' A NULL count leaves the field empty even when date_last_bought was read with a
                ' value just above.
                _dayssincebought = reader.GetInt32(i)
            End If
        End If


    End Sub

    ''' <summary>
    ''' The XML element is built anew on every read of this property, and its Value is returned as
    ''' plain text.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' The first_purchase CTE takes, for each stockno on goods-received detail lines, the
            ' earliest ARRIVED_DATE of the linked receiving headers. The main select is driven by
            ' STOCK_UNIT_PRICE, and every other table is left-joined through stmaster, so each
            ' unit-price row appears even when lookups fail. A product with three unit rows gives
            ' three records. CAST('TODAY' AS DATE) is the server's current date, and subtracting a
            ' date from it gives a day count, so receiving five days ago gives 5.
            Dim xdoc = <sql><![CDATA[with first_purchase as (
select stockno,min(ST_GOODS_RECEIVING.ARRIVED_DATE) as date_first_bought 
from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
group by stockno
)

select
stmaster.stcode,
stmaster.DESCRIPTION1,
stmaster.barcode,
stmaster.ISACTIVE,
stmaster.USE_GROUP_PRICING,
stmaster.vatnosales,
stmaster.SERVICEITEM,
stmaster.NSIITEM,
stmaster.BOM,
stmaster.IS_DISCOUNT,
stmaster.IS_TRADE_IN,
STBINLOCATIONS.DESCRIPTION as bin_description,
stgroups.DISPLAY_TEXT as stock_group,
CRMASTER.NAMETRADING as supplier_nametrading,
STOCK_SUPPLIER.LIST_PRICE,
STOCK_SUPPLIER.LIST_DATE,
STOCK_UNIT_PRICE.*,
stmaster.INSTOCK,
stmaster.STOCK_AVAILABLE,
first_purchase.date_first_bought,
iif(Extract(YEAR FROM first_purchase.date_first_bought) = 1, NULL, (CAST('TODAY' AS DATE) - first_purchase.date_first_bought)) AS DaysSinceFirstPurchase,
STMASTER.DATEBOUGHT as date_last_bought,
iif(Extract(YEAR FROM STMASTER.DATEBOUGHT) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATEBOUGHT)) AS DaysSinceBought

from STOCK_UNIT_PRICE
left join stmaster on (STOCK_UNIT_PRICE.STOCKNO = stmaster.STOCKNO)
left join STBINLOCATIONS on (stmaster.BIN = STBINLOCATIONS.GROUPNO)
left join stgroups on (stmaster.GROUPNO = stgroups.GROUPNO)
left join CRMASTER on (stmaster.SUPPLIERNO = CRMASTER.CREDITORNO)
left join STOCK_SUPPLIER on STOCK_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO and STOCK_SUPPLIER.stockno = stmaster.stockno  
left join first_purchase on first_purchase.stockno = stmaster.stockno]]></sql>
            ' The SQL sits in a CDATA section of an XML literal, so it can hold <, > and &
            ' unescaped. Value returns the text without the CDATA markers. The text must not
            ' contain ]]>, which would end the section.
            Return xdoc.Value
        End Get
    End Property
    ''' <summary>
    ''' If one text gains a join or filter that the other lacks, the reported count no longer
    ''' matches the rows the select returns.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Wraps the whole select, CTE included, as a derived table, so the count equals the
            ' rows the select returns, including rows repeated by the joins. The two strings are
            ' separate, so any edit to the select text has to be copied here as well.
            Dim xdoc = <sql><![CDATA[SELECT count(*) FROM (with first_purchase as (
select stockno,min(ST_GOODS_RECEIVING.ARRIVED_DATE) as date_first_bought 
from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
group by stockno
)

select
stmaster.stcode,
stmaster.DESCRIPTION1,
stmaster.barcode,
stmaster.ISACTIVE,
stmaster.USE_GROUP_PRICING,
stmaster.vatnosales,
stmaster.SERVICEITEM,
stmaster.NSIITEM,
stmaster.BOM,
stmaster.IS_DISCOUNT,
stmaster.IS_TRADE_IN,
STBINLOCATIONS.DESCRIPTION as bin_description,
stgroups.DISPLAY_TEXT as stock_group,
CRMASTER.NAMETRADING as supplier_nametrading,
STOCK_SUPPLIER.LIST_PRICE,
STOCK_SUPPLIER.LIST_DATE,
STOCK_UNIT_PRICE.*,
stmaster.INSTOCK,
stmaster.STOCK_AVAILABLE,
first_purchase.date_first_bought,
iif(Extract(YEAR FROM first_purchase.date_first_bought) = 1, NULL, (CAST('TODAY' AS DATE) - first_purchase.date_first_bought)) AS DaysSinceFirstPurchase,
STMASTER.DATEBOUGHT as date_last_bought,
iif(Extract(YEAR FROM STMASTER.DATEBOUGHT) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATEBOUGHT)) AS DaysSinceBought

from STOCK_UNIT_PRICE
left join stmaster on (STOCK_UNIT_PRICE.STOCKNO = stmaster.STOCKNO)
left join STBINLOCATIONS on (stmaster.BIN = STBINLOCATIONS.GROUPNO)
left join stgroups on (stmaster.GROUPNO = stgroups.GROUPNO)
left join CRMASTER on (stmaster.SUPPLIERNO = CRMASTER.CREDITORNO)
left join STOCK_SUPPLIER on STOCK_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO and STOCK_SUPPLIER.stockno = stmaster.stockno  
left join first_purchase on first_purchase.stockno = stmaster.stockno)]]></sql>
            ' Value strips the CDATA markers here just as in __SQL_Select_All; the only difference
            ' from that text is the outer SELECT count(*) FROM ( ... ) wrapper.
            Return xdoc.Value
        End Get
    End Property
End Class
End Namespace
