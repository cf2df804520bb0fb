' Holds one row of an extended stock lookup as a set of change-notifying properties, and can
' recast that row's stock figures to a single warehouse. Each setter stores its value and calls
' PropertyHasChanged only when the new value differs, with separate null handling for strings and
' nullable types. TransferFromWarehouseLevel and GlobalLevel share GlobalOnHand and
' GlobalAvailable: both copy instock and stock_available into them inside a
' SuspendPropertyChangeEvent and ResumePropertyChangeEvent pair. The warehouse load then
' overwrites the stock figures and recomputes the extended values from the level row.
' SpecialPriceDiscountPercPr10 is worked out on every read, and the __table, __primarykey and
' __pkcolname overrides give the base class no table and no key.
Imports System.Runtime.Serialization
Imports melredor.Utils
Imports System.ComponentModel

Namespace Queries
Partial Public Class stock_lookup_extended
    Inherits DDBaseGeneric(Of stock_lookup_extended)

    ''' <summary>
    ''' Replaces the row's stock figures with one warehouse's level. It first keeps the
    ''' all-warehouse totals in GlobalOnHand and GlobalAvailable. Item-level values such as avecopr,
    ''' onorder, supplistprice and buyunit_qty are used as they stand; they are not narrowed to the
    ''' warehouse.
    ''' </summary>
    Public Sub TransferFromWarehouseLevel(rowlvl As Stock.Stock_Warehouse_Level)

        ' Every assignment below runs between Suspend and Resume. Any new field set by this method
        ' belongs inside that pair, not after ResumePropertyChangeEvent.
        Me.SuspendPropertyChangeEvent()

        ' This must come before the branches below, which overwrite instock and stock_available.
        ' Each call copies whatever those hold at that moment. The globals therefore hold
        ' all-warehouse totals only on the first warehouse load after the row was filled; a second
        ' call copies the previous warehouse's figures.
        Me.GlobalOnHand = instock
        ' GlobalAvailable is taken from stock_available as it stands, not recomputed from on hand
        ' and reserved, so it keeps whatever availability figure the row held when this ran.
        Me.GlobalAvailable = stock_available

        ' With no level row the warehouse figures read as zero. confirmed_demand is not assigned
        ' here and keeps its previous value. available_plus_onorder becomes 0 even though onorder
        ' itself is unchanged.
        If rowlvl Is Nothing Then
            ' Each reset goes through its property setter, so a figure that is already 0 raises
            ' nothing, and only figures that were non-zero count as changes.
            instock = 0
            stock_available = 0
            stock_reserved = 0
            ' avgcostext and supplistext are zeroed directly here rather than derived, so avecopr,
            ' supplistprice and buyunit_qty are not read at all in this branch.
            avgcostext = 0
            available_plus_onorder = 0
            stock_unreserved = 0
            supplistext = 0
            ' stock_shortage ends at 0 here, which matches the other branch for a warehouse whose
            ' quantity_shortage is 0, so a missing level row and an empty one look alike for this
            ' figure.
            stock_shortage = 0
        Else
            ' This is the only place in this file that sets confirmed_demand.
            confirmed_demand = rowlvl.quantity_confirmed_demand
            ' This is on hand minus confirmed demand, not minus quantity_reserved, and it has no
            ' floor at zero. For example 10 on hand and 3 demand gives 7, while 10 on hand and 12
            ' demand gives -2.
            stock_unreserved = rowlvl.quantity_on_hand - rowlvl.quantity_confirmed_demand
            ' The derived values in this branch read rowlvl directly rather than instock or
            ' stock_available, so the order of the assignments inside Else does not change any
            ' result.
            instock = rowlvl.quantity_on_hand
            ' Taken as the level row gives it. It is not recomputed here from on hand and
            ' reserved, so instock, stock_available and stock_reserved need not add up to each
            ' other.
            stock_available = rowlvl.quantity_available
            ' stock_reserved is copied and used by nothing else in this method; none of the
            ' derived figures below read it.
            stock_reserved = rowlvl.quantity_reserved
            ' Extended value at average cost, for example 2.50 x 8 on hand = 20.00. A negative on
            ' hand gives a negative value.
            avgcostext = avecopr * rowlvl.quantity_on_hand
            ' onorder is the row's own figure, not the warehouse's. For example 4 available + 6 on
            ' order = 10.
            available_plus_onorder = rowlvl.quantity_available + onorder
            ' The list price is per buying unit, so it is divided down to one unit before scaling
            ' by on hand. For example 120 / 12 x 5 = 50. Math.Max makes any buyunit_qty below 1,
            ' including 0, negative or 0.5, count as 1, so there is no division by zero. Because
            ' the division comes first, 100 / 3 x 3 gives 99.999... rather than 100.
            supplistext = supplistprice / Math.Max(buyunit_qty, 1D) * rowlvl.quantity_on_hand
            ' Copied as given, with no floor at zero and no link to stock_unreserved, so a row can
            ' show both a shortage and a positive unreserved figure.
            stock_shortage = rowlvl.quantity_shortage
        End If

        ' Both branches fall through to this line, as neither has an early Return, so every path
        ' that finishes the If block reaches this Resume matching the Suspend at the top.
        Me.ResumePropertyChangeEvent()

    End Sub

    ''' <summary>
    ''' Holds the all-warehouse on hand captured before per-warehouse figures replace instock. As an
    ''' auto-property it never calls PropertyHasChanged.
    ''' </summary>
    Public Property GlobalOnHand As Decimal

    ''' <summary>
    ''' Holds the all-warehouse available quantity, captured alongside GlobalOnHand. It raises no
    ''' change notification either.
    ''' </summary>
    Public Property GlobalAvailable As Decimal

    ''' <summary>
    ''' Takes the same snapshot that TransferFromWarehouseLevel takes first, but changes no
    ''' warehouse figures. It suits a row that keeps its all-warehouse values. Called after a
    ''' warehouse load, it copies that warehouse's figures instead.
    ''' </summary>
    Public Sub GlobalLevel()

        ' The two assignments below touch only auto-properties, so no change notification arises
        ' between this Suspend and the matching Resume.
        Me.SuspendPropertyChangeEvent()

        Me.GlobalOnHand = instock
        Me.GlobalAvailable = stock_available

        Me.ResumePropertyChangeEvent()

    End Sub

    ''' <summary>
    ''' Percentage by which the special price, tax inclusive, is below price list 10, tax inclusive.
    ''' It is recomputed on every read and nothing is stored. A special above the list price gives a
    ''' negative percentage.
    ''' </summary>
    Public ReadOnly Property SpecialPriceDiscountPercPr10() As Decimal
        Get

            ' No special price means no discount, rather than a 100% discount.
            If special_inc = 0 Then
                Return 0
            End If
            ' Without this guard the Decimal division below would throw DivideByZeroException.
            If pr10_inc = 0 Then
                Return 0
            End If

            ' Starts at 0 and is only reassigned inside the Try, so the normal path returns it
            ' from inside the Try while the Catch returns its own literal 0.
            Dim specialperc As Decimal = 0D

            Try

                ' For example special 80 and list 100: (1 - 0.8) x 100 = 20. Special 120 and list
                ' 100 gives -20.
                specialperc = (1 - (special_inc / pr10_inc)) * 100D
                ' The result is not rounded. Special 2 over list 3 gives 1 - 0.6666... then x 100,
                ' about 33.33 carried to many decimal places, and any rounding is left to the
                ' caller.
                Return specialperc

            Catch ex As Exception
                ' With both zero cases handled above, this mainly catches Decimal overflow, for
                ' example a very large special over a tiny list price. It then reports 0 rather
                ' than throwing from a property read.
                Return 0
            End Try

        End Get
    End Property

    ''' <summary>
    ''' A fixed string, kept out of serialized data by IgnoreDataMember. It does not change with the
    ''' row's values.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "b7d027bb52b95dc4d67f9e6098dbb519d1d054c8"
        End Get
    End Property

    ''' <summary>
    ''' This row is not bound to a table; Nothing is returned to the base class.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No key exists for this row. The getter always returns Nothing and the setter discards any
    ''' value assigned.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Unlike __table and __primarykey, which return Nothing, this returns an empty String, so a
    ''' caller can read its Length without a null check.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Starts as Nothing, so the first assignment of any non-null string, even an empty one, counts
    ''' as a change and raises PropertyHasChanged.
    ''' </summary>
    Private _binloc As String

    ''' <summary>
    ''' Every setter in this class raises PropertyHasChanged only when the value really changes, so
    ''' assigning the same value again is silent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property binloc() As String
        Get
            Return Me._binloc
        End Get
        Set(value As String)
            ' changed gathers the outcome of both null branches so that the store and the
            ' notification below are written once, after the comparison.
            Dim changed As Boolean = False
            ' Setting Nothing over Nothing raises nothing. Setting Nothing over any string,
            ' including an empty one, counts as a change.
            If value Is Nothing Then
                If (Me._binloc Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                ' String.Equals(String) compares ordinally and is case sensitive. A change only in
                ' letter case, such as "a1" to "A1", raises PropertyHasChanged.
                If (Not (value.Equals(Me._binloc) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                ' The field is stored before PropertyHasChanged, so handlers that read binloc see
                ' the new value.
                Me._binloc = value
                PropertyHasChanged("binloc")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Like every String backing field here it starts as Nothing, so an empty barcode and no
    ''' barcode are two different states for the setter.
    ''' </summary>
    Private _barcode As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property barcode() As String
        Get
            Return Me._barcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' The Nothing case is split off first because value.Equals below would throw
            ' NullReferenceException if called on a null value.
            If value Is Nothing Then
                If (Me._barcode Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                ' No trimming or normalising is done, so "123" and "123 " are different values and
                ' swapping between them stores the new one and raises PropertyHasChanged.
                If (Not (value.Equals(Me._barcode) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._barcode = value
                PropertyHasChanged("barcode")
            End If
        End Set

    End Property

    ''' <summary>
    ''' A Nullable(Of Date) starts with no value, so the first assignment of any date, including the
    ''' minimum Date, is a change.
    ''' </summary>
    Private _datebought As System.Nullable(Of Date)

    ''' <summary>
    ''' The nullable setters treat Nothing to Nothing as no change, and a value to Nothing or
    ''' Nothing to a value as a change.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property datebought() As System.Nullable(Of Date)
        Get
            Return Me._datebought
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            ' When the new value is empty only the old value's HasValue matters; whatever date was
            ' stored is then dropped and the change is announced.
            If (value.HasValue = False) Then
                If Me._datebought.HasValue Then
                    changed = True
                End If
            Else
                ' The Date comparison includes the time of day, so the same date at a different
                ' time raises PropertyHasChanged.
                If (Not (value.Equals(Me._datebought) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._datebought = value
                PropertyHasChanged("datebought")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts with no value, so a row that has never been given a sale date reads Nothing rather
    ''' than a default Date.
    ''' </summary>
    Private _datesold As System.Nullable(Of Date)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property datesold() As System.Nullable(Of Date)
        Get
            Return Me._datesold
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._datesold.HasValue Then
                    changed = True
                End If
            Else
                ' DateTime equality compares ticks and ignores Kind, so the same clock time marked
                ' Utc in one value and Local in the other is treated as unchanged.
                If (Not (value.Equals(Me._datesold) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._datesold = value
                PropertyHasChanged("datesold")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts as Nothing, so code that reads description1 before it is set must allow for a null
    ''' String.
    ''' </summary>
    Private _description1 As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property description1() As String
        Get
            Return Me._description1
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._description1 Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                ' The ordinal comparison means two strings that look alike but use different
                ' Unicode forms, such as a precomposed accent and a combining one, count as a
                ' change.
                If (Not (value.Equals(Me._description1) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._description1 = value
                PropertyHasChanged("description1")
            End If
        End Set

    End Property

    Private _stockgroup As String

    ''' <summary>
    ''' Overridable, so a derived class can replace this setter, and with it the change check and
    ''' the PropertyHasChanged call.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stockgroup() As String
        Get
            Return Me._stockgroup
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._stockgroup Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._stockgroup) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._stockgroup = value
                PropertyHasChanged("stockgroup")
            End If
        End Set

    End Property

    Private _crcode As String

    ''' <summary>
    ''' DataMember marks crcode for data-contract serialization, unlike the members above marked
    ''' IgnoreDataMember, which are left out.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property crcode() As String
        Get
            Return Me._crcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._crcode Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._crcode) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._crcode = value
                PropertyHasChanged("crcode")
            End If
        End Set

    End Property

    Private _supplier_namereg As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplier_namereg() As String
        Get
            Return Me._supplier_namereg
        End Get
        Set(value As String)
            ' The setter has the same three steps as binloc: decide whether the value changed,
            ' then store it, then announce it.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._supplier_namereg Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._supplier_namereg) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                ' PropertyHasChanged receives the name as a literal string, so renaming this
                ' property without updating the literal would announce the old name.
                Me._supplier_namereg = value
                PropertyHasChanged("supplier_namereg")
            End If
        End Set

    End Property

    Private _supplier_nametrade As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplier_nametrade() As String
        Get
            Return Me._supplier_nametrade
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._supplier_nametrade Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._supplier_nametrade) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._supplier_nametrade = value
                PropertyHasChanged("supplier_nametrade")
            End If
        End Set

    End Property

    ''' <summary>
    ''' No format or length check is made; any String, including one with spaces or of any length,
    ''' is stored as given.
    ''' </summary>
    Private _stcode As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stcode() As String
        Get
            Return Me._stcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._stcode Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._stcode) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts at 0, so avgcostext stays 0 after a warehouse load until avecopr is set to a non-zero
    ''' value.
    ''' </summary>
    Private _avecopr As Decimal

    ''' <summary>
    ''' avecopr is multiplied by the warehouse on hand in TransferFromWarehouseLevel to give
    ''' avgcostext.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property avecopr() As Decimal
        Get
            Return Me._avecopr
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal equality ignores scale, so 1.0 and 1.00 are equal. Assigning 1.00 over 1.0
            ' raises no event and the stored value keeps its old scale.
            If Not (Me._avecopr = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._avecopr = value
                PropertyHasChanged("avecopr")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts at 0, so calling GlobalLevel or TransferFromWarehouseLevel before the row is filled
    ''' stores 0 in GlobalOnHand.
    ''' </summary>
    Private _instock As Decimal

    ''' <summary>
    ''' Until TransferFromWarehouseLevel runs this holds the figure copied into GlobalOnHand.
    ''' Afterwards it holds one warehouse's on hand, or 0 when no level row was given.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property instock() As Decimal
        Get
            Return Me._instock
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' There is no range check, so a negative stock figure passes the comparison and is
            ' stored like any other.
            If Not (Me._instock = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._instock = value
                PropertyHasChanged("instock")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts at 0, the same default as instock, so an unfilled row gives 0 for both globals.
    ''' </summary>
    Private _stock_available As Decimal

    ''' <summary>
    ''' Copied into GlobalAvailable before a warehouse load replaces it. Afterwards it is that
    ''' warehouse's available quantity.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stock_available() As Decimal
        Get
            Return Me._stock_available
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._stock_available = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._stock_available = value
                PropertyHasChanged("stock_available")
            End If
        End Set

    End Property

    Private _stock_reserved As Decimal

    ''' <summary>
    ''' Replaced by the warehouse's quantity_reserved. It does not feed stock_unreserved, which uses
    ''' confirmed demand instead.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stock_reserved() As Decimal
        Get
            Return Me._stock_reserved
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._stock_reserved = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._stock_reserved = value
                PropertyHasChanged("stock_reserved")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Changing onorder after a warehouse load does not update available_plus_onorder; that sum is
    ''' only formed inside TransferFromWarehouseLevel.
    ''' </summary>
    Private _onorder As Decimal

    ''' <summary>
    ''' TransferFromWarehouseLevel adds this unchanged to the warehouse's available quantity. It is
    ''' never reset there, even when no level row is given.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property onorder() As Decimal
        Get
            Return Me._onorder
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._onorder = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._onorder = value
                PropertyHasChanged("onorder")
            End If
        End Set

    End Property

    Private _available_plus_onorder As Decimal

    ''' <summary>
    ''' Derived in TransferFromWarehouseLevel from the warehouse's available quantity plus onorder.
    ''' Setting it directly is overwritten on the next load.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property available_plus_onorder() As Decimal
        Get
            Return Me._available_plus_onorder
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._available_plus_onorder = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._available_plus_onorder = value
                PropertyHasChanged("available_plus_onorder")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts False, so assigning False to a fresh row raises nothing, while assigning True is the
    ''' first change.
    ''' </summary>
    Private _isactive As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property isactive() As Boolean
        Get
            Return Me._isactive
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Boolean setters compare directly; only a true/false flip raises PropertyHasChanged.
            If (Me._isactive <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._isactive = value
                PropertyHasChanged("isactive")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts as Nothing, so 0 and no value are different states here; assigning 0 to a fresh row
    ''' counts as a change.
    ''' </summary>
    Private _stockno As System.Nullable(Of Integer)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stockno() As System.Nullable(Of Integer)
        Get
            Return Me._stockno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._stockno.HasValue Then
                    changed = True
                End If
            Else
                ' Nullable(Of Integer).Equals compares the held values, so 5 over 5 is silent and
                ' 5 over Nothing is a change.
                If (Not (value.Equals(Me._stockno) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Kept apart from supplistprice; setting the price does not touch this date, and setting the
    ''' date does not touch the price.
    ''' </summary>
    Private _supplistdate As System.Nullable(Of Date)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplistdate() As System.Nullable(Of Date)
        Get
            Return Me._supplistdate
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._supplistdate.HasValue Then
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._supplistdate) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._supplistdate = value
                PropertyHasChanged("supplistdate")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts at 0, and with a price of 0 the warehouse load gives supplistext 0 whatever the on
    ''' hand quantity is.
    ''' </summary>
    Private _supplistprice As Decimal

    ''' <summary>
    ''' This price is per buying unit. TransferFromWarehouseLevel divides it by buyunit_qty, with
    ''' anything below 1 treated as 1, before multiplying by on hand.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplistprice() As Decimal
        Get
            Return Me._supplistprice
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Negative prices pass this check and are stored, and they would give a negative
            ' supplistext after a warehouse load.
            If Not (Me._supplistprice = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._supplistprice = value
                PropertyHasChanged("supplistprice")
            End If
        End Set

    End Property

    ''' <summary>
    ''' A plain stored value; nothing in this class derives it from datesold, so the two can
    ''' disagree if only one is set.
    ''' </summary>
    Private _dayssincesold As System.Nullable(Of Integer)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property dayssincesold() As System.Nullable(Of Integer)
        Get
            Return Me._dayssincesold
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._dayssincesold.HasValue Then
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._dayssincesold) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._dayssincesold = value
                PropertyHasChanged("dayssincesold")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Like dayssincesold, this is not computed from datebought here; each keeps whatever was last
    ''' assigned to it.
    ''' </summary>
    Private _dayssincebought As System.Nullable(Of Integer)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property dayssincebought() As System.Nullable(Of Integer)
        Get
            Return Me._dayssincebought
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._dayssincebought.HasValue Then
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._dayssincebought) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._dayssincebought = value
                PropertyHasChanged("dayssincebought")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Stored as given and not recomputed when datebought or datesold changes, so it reflects only
    ''' the last value set directly.
    ''' </summary>
    Private _daysbetweenboughtsold As System.Nullable(Of Integer)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property daysbetweenboughtsold() As System.Nullable(Of Integer)
        Get
            Return Me._daysbetweenboughtsold
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._daysbetweenboughtsold.HasValue Then
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._daysbetweenboughtsold) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._daysbetweenboughtsold = value
                PropertyHasChanged("daysbetweenboughtsold")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Setting avgcostext by hand lasts only until the next TransferFromWarehouseLevel call, which
    ''' replaces it in both branches.
    ''' </summary>
    Private _avgcostext As Decimal

    ''' <summary>
    ''' Derived in TransferFromWarehouseLevel as avecopr x warehouse on hand, and 0 when no level
    ''' row is given.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property avgcostext() As Decimal
        Get
            Return Me._avgcostext
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._avgcostext = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._avgcostext = value
                PropertyHasChanged("avgcostext")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Holds the unrounded result of the division in TransferFromWarehouseLevel, so it can carry
    ''' many decimal places, such as 99.999... for 100 / 3 x 3.
    ''' </summary>
    Private _supplistext As Decimal

    ''' <summary>
    ''' Derived in TransferFromWarehouseLevel from supplistprice per single unit times warehouse on
    ''' hand, and 0 when no level row is given.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplistext() As Decimal
        Get
            Return Me._supplistext
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._supplistext = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._supplistext = value
                PropertyHasChanged("supplistext")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts as Nothing like the other String fields; it is stored as given with no derivation
    ''' from description1 or stcode.
    ''' </summary>
    Private _root_display_text As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property root_display_text() As String
        Get
            Return Me._root_display_text
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._root_display_text Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._root_display_text) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._root_display_text = value
                PropertyHasChanged("root_display_text")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts False; only a flip between True and False raises PropertyHasChanged.
    ''' </summary>
    Private _is_web As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_web() As Boolean
        Get
            Return Me._is_web
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._is_web <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._is_web = value
                PropertyHasChanged("is_web")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Raises PropertyHasChanged like the stored data fields, so toggling selection notifies
    ''' listeners in the same way that editing a value does.
    ''' </summary>
    Private _selected As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property selected() As Boolean
        Get
            Return Me._selected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._selected <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._selected = value
                PropertyHasChanged("selected")
            End If
        End Set

    End Property

    ''' <summary>
    ''' The ten pricelist flags are independent Booleans; setting one True does not clear any of the
    ''' others.
    ''' </summary>
    Private _pricelist1 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist1() As Boolean
        Get
            Return Me._pricelist1
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist1 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist1 = value
                PropertyHasChanged("pricelist1")
            End If
        End Set

    End Property

    Private _pricelist2 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist2() As Boolean
        Get
            Return Me._pricelist2
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist2 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist2 = value
                PropertyHasChanged("pricelist2")
            End If
        End Set

    End Property

    Private _pricelist3 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist3() As Boolean
        Get
            Return Me._pricelist3
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist3 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist3 = value
                PropertyHasChanged("pricelist3")
            End If
        End Set

    End Property

    Private _pricelist4 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist4() As Boolean
        Get
            Return Me._pricelist4
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist4 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist4 = value
                PropertyHasChanged("pricelist4")
            End If
        End Set

    End Property

    Private _pricelist5 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist5() As Boolean
        Get
            Return Me._pricelist5
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist5 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist5 = value
                PropertyHasChanged("pricelist5")
            End If
        End Set

    End Property

    Private _pricelist6 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist6() As Boolean
        Get
            Return Me._pricelist6
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist6 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist6 = value
                PropertyHasChanged("pricelist6")
            End If
        End Set

    End Property

    Private _pricelist7 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist7() As Boolean
        Get
            Return Me._pricelist7
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist7 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist7 = value
                PropertyHasChanged("pricelist7")
            End If
        End Set

    End Property

    Private _pricelist8 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist8() As Boolean
        Get
            Return Me._pricelist8
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist8 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist8 = value
                PropertyHasChanged("pricelist8")
            End If
        End Set

    End Property

    Private _pricelist9 As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist9() As Boolean
        Get
            Return Me._pricelist9
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist9 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist9 = value
                PropertyHasChanged("pricelist9")
            End If
        End Set

    End Property

    ''' <summary>
    ''' SpecialPriceDiscountPercPr10 does not read this flag, so the percentage is worked out from
    ''' pr10_inc whether this is True or False.
    ''' </summary>
    Private _pricelist10 As Boolean

    ''' <summary>
    ''' Its price, pr10_inc, is the base that SpecialPriceDiscountPercPr10 measures the special
    ''' price against.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricelist10() As Boolean
        Get
            Return Me._pricelist10
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._pricelist10 <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._pricelist10 = value
                PropertyHasChanged("pricelist10")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Stored as text only; nothing in this class uses it to choose a method, and avgcostext is
    ''' always formed from avecopr.
    ''' </summary>
    Private _valuationmethod As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property valuationmethod() As String
        Get
            Return Me._valuationmethod
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._valuationmethod Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._valuationmethod) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._valuationmethod = value
                PropertyHasChanged("valuationmethod")
            End If
        End Set

    End Property

    ''' <summary>
    ''' The discount percentage is worked out the same way whatever text this holds; no code here
    ''' reads it.
    ''' </summary>
    Private _pricing_method As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property pricing_method() As String
        Get
            Return Me._pricing_method
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._pricing_method Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._pricing_method) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._pricing_method = value
                PropertyHasChanged("pricing_method")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts False; nothing in this class changes how quantities are handled when it is True.
    ''' </summary>
    Private _is_scaleitem As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_scaleitem() As Boolean
        Get
            Return Me._is_scaleitem
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._is_scaleitem <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._is_scaleitem = value
                PropertyHasChanged("is_scaleitem")
            End If
        End Set

    End Property

    Private _is_trade_in As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_trade_in() As Boolean
        Get
            Return Me._is_trade_in
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._is_trade_in <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._is_trade_in = value
                PropertyHasChanged("is_trade_in")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Only a flag on the row; setting it True removes nothing here and raises PropertyHasChanged
    ''' like any other field.
    ''' </summary>
    Private _delete_ As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property delete_() As Boolean
        Get
            Return Me._delete_
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._delete_ <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._delete_ = value
                PropertyHasChanged("delete_")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Nullable, so a row can hold no value, which differs from 0 for the change check.
    ''' </summary>
    Private _vatnopurchases As System.Nullable(Of Integer)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property vatnopurchases() As System.Nullable(Of Integer)
        Get
            Return Me._vatnopurchases
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._vatnopurchases.HasValue Then
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._vatnopurchases) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._vatnopurchases = value
                PropertyHasChanged("vatnopurchases")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Kept separately from vatnopurchases; setting one does not change the other.
    ''' </summary>
    Private _vatnosales As System.Nullable(Of Integer)

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property vatnosales() As System.Nullable(Of Integer)
        Get
            Return Me._vatnosales
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If (value.HasValue = False) Then
                If Me._vatnosales.HasValue Then
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._vatnosales) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._vatnosales = value
                PropertyHasChanged("vatnosales")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts False; like the other Boolean setters it raises nothing when given the value it
    ''' already holds.
    ''' </summary>
    Private _haspic As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property haspic() As Boolean
        Get
            Return Me._haspic
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._haspic <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._haspic = value
                PropertyHasChanged("haspic")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Compared ordinally like the other strings, so the same number with different letter case or
    ''' spacing is stored as a new value.
    ''' </summary>
    Private _supplierstno As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplierstno() As String
        Get
            Return Me._supplierstno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._supplierstno Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._supplierstno) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._supplierstno = value
                PropertyHasChanged("supplierstno")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Independent of supplierstno and instock; no code here sets it from either of them.
    ''' </summary>
    Private _supplier_has_stock As Boolean

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplier_has_stock() As Boolean
        Get
            Return Me._supplier_has_stock
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If (Me._supplier_has_stock <> value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._supplier_has_stock = value
                PropertyHasChanged("supplier_has_stock")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Starts as Nothing; an empty brand name and no brand name are different states for the
    ''' setter.
    ''' </summary>
    Private _brand_name As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property brand_name() As String
        Get
            Return Me._brand_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._brand_name Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._brand_name) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._brand_name = value
                PropertyHasChanged("brand_name")
            End If
        End Set

    End Property

    ''' <summary>
    ''' vatpur, vatsale, vatsyspur and taxsyssale are four separate strings; changing one does not
    ''' change the others.
    ''' </summary>
    Private _vatpur As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property vatpur() As String
        Get
            Return Me._vatpur
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._vatpur Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._vatpur) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._vatpur = value
                PropertyHasChanged("vatpur")
            End If
        End Set

    End Property

    Private _vatsale As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property vatsale() As String
        Get
            Return Me._vatsale
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._vatsale Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._vatsale) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._vatsale = value
                PropertyHasChanged("vatsale")
            End If
        End Set

    End Property

    Private _vatsyspur As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property vatsyspur() As String
        Get
            Return Me._vatsyspur
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._vatsyspur Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._vatsyspur) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._vatsyspur = value
                PropertyHasChanged("vatsyspur")
            End If
        End Set

    End Property

    Private _taxsyssale As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property taxsyssale() As String
        Get
            Return Me._taxsyssale
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If (Me._taxsyssale Is Nothing) Then
                Else
                    changed = True
                End If
            Else
                If (Not (value.Equals(Me._taxsyssale) = True)) Then
                    changed = True
                Else
                End If
            End If
            If (changed = True) Then
                Me._taxsyssale = value
                PropertyHasChanged("taxsyssale")
            End If
        End Set

    End Property

    ''' <summary>
    ''' mu, margin_avgcost and margin_lastpurchase are each stored as given; nothing in this class
    ''' computes one from the others or from the prices.
    ''' </summary>
    Private _mu As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property mu() As Decimal
        Get
            Return Me._mu
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._mu = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._mu = value
                PropertyHasChanged("mu")
            End If
        End Set

    End Property

    ''' <summary>
    ''' No range check, so a negative margin is stored and announced like any other value.
    ''' </summary>
    Private _margin_avgcost As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property margin_avgcost() As Decimal
        Get
            Return Me._margin_avgcost
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._margin_avgcost = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._margin_avgcost = value
                PropertyHasChanged("margin_avgcost")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Not recomputed when avecopr or any price changes; it holds the last value assigned.
    ''' </summary>
    Private _margin_lastpurchase As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property margin_lastpurchase() As Decimal
        Get
            Return Me._margin_lastpurchase
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not (Me._margin_lastpurchase = value) Then
                changed = True
            End If
            If (changed = True) Then
                Me._margin_lastpurchase = value
                PropertyHasChanged("margin_lastpurchase")
            End If
        End Set

    End Property

    ''' <summary>
    ''' These fields start at their type defaults: Decimal 0, Boolean False, and String and Nullable
    ''' Nothing.
    ''' </summary>
    Private _last_purchase_cost As Decimal
    Private _main_unitno As System.Nullable(Of Integer)
    Private _serviceitem As Boolean
    Private _buyunit_name As String
    ''' <summary>
    ''' Decimal, so a fractional quantity such as 0.5 can be held here as well as whole numbers.
    ''' </summary>
    Private _buyunit_qty As Decimal
    Private _buying_unitno As System.Nullable(Of Integer)
    Private _nsiitem As Boolean
    Private _use_group_pricing As Boolean
    Private _su_inc_or_exc As String
    Private _su_fixedormarkup As String
    Private _su_markup10 As Decimal
    ''' <summary>
    ''' The only Nullable(Of Long) field in the class; the other nullable numbers are Integer.
    ''' </summary>
    Private _su_margin10 As System.Nullable(Of Long)
    ''' <summary>
    ''' Ten price fields excluding tax, one per price list, each starting at 0.
    ''' </summary>
    Private _pr1_exc As Decimal
    Private _pr2_exc As Decimal
    Private _pr3_exc As Decimal
    Private _pr4_exc As Decimal
    Private _pr5_exc As Decimal
    Private _pr6_exc As Decimal
    Private _pr7_exc As Decimal
    Private _pr8_exc As Decimal
    Private _pr9_exc As Decimal
    Private _pr10_exc As Decimal
    ''' <summary>
    ''' Ten price fields including tax, matching the exclusive set above one for one, each starting
    ''' at 0.
    ''' </summary>
    Private _pr1_inc As Decimal
    Private _pr2_inc As Decimal
    Private _pr3_inc As Decimal
    Private _pr4_inc As Decimal
    Private _pr5_inc As Decimal
    Private _pr6_inc As Decimal
    Private _pr7_inc As Decimal
    Private _pr8_inc As Decimal
    Private _pr9_inc As Decimal
    Private _pr10_inc As Decimal
    Private _visible_sales As Boolean
    ''' <summary>
    ''' Nothing on a begin or end field is a separate state from any date, and these four date
    ''' fields start that way.
    ''' </summary>
    Private _special_begin As System.Nullable(Of Date)
    Private _special_end As System.Nullable(Of Date)
    Private _special_exc As Decimal
    Private _special_inc As Decimal
    Private _special_while_stocklasts As Boolean
    Private _special_restriction As String
    Private _special_active As Boolean
    Private _special_l2_begin As System.Nullable(Of Date)
    Private _special_l2_end As System.Nullable(Of Date)
    ''' <summary>
    ''' Held as a Decimal percentage, starting at 0.
    ''' </summary>
    Private _special_l2_discount_perc As Decimal
    Private _description2 As String
    Private _is_longdescription_empty As Boolean
    Private _mass_kg As Decimal
    Private _width_ As Decimal
    Private _length_ As Decimal
    Private _height_ As Decimal
    Private _serialnumbertracking As Boolean
    Private _is_web_featured As Boolean
    Private _turnover_ratio As Decimal
    Private _averagesales As Decimal
    Private _customlist1_description As String
    Private _customlist2_description As String
    Private _customlist3_description As String
    Private _customlist4_description As String
    Private _stockgroupno As System.Nullable(Of Integer)
    Private _statusname As String
    Private _webshop_virtualitem As Boolean
    Private _masteritemcode As String
    Private _masteritemstockno As System.Nullable(Of Integer)
    Private _is_webcombo As Boolean
    Private _is_consignment As Boolean
    Private _date_added As System.Nullable(Of Date)
    Private _is_quicksale As Boolean
    Private _is_discontinued As Boolean
    Private _model As String
    Private _minorder As Decimal
    Private _reorderlevel As Decimal
    Private _reorderqtymanual As Decimal
    Private _is_on_sale As Boolean
    ''' <summary>
    ''' Starts at 0, like the other Decimal fields in this block.
    ''' </summary>
    Private _stock_shortage As Decimal
    ''' <summary>
    ''' TransferFromWarehouseLevel leaves _confirmed_demand untouched when it is given no level row.
    ''' </summary>
    Private _confirmed_demand As Decimal
    Private _stock_condition As String
    Private _bom As Boolean
    Private _recipeitem As Boolean
    Private _web_backordertype As String
    ''' <summary>
    ''' TransferFromWarehouseLevel fills _stock_unreserved as on hand minus confirmed demand, so it
    ''' can be negative.
    ''' </summary>
    Private _stock_unreserved As Decimal
    Private _editdate As System.Nullable(Of Date)
    Private _has_commission As Boolean
    Private _masterisweb As Boolean
    Private _itemonweb As Boolean
    Private _is_labour As Boolean
    Private _is_giftvoucher As Boolean
    Private _is_discount As Boolean
    Private _is_lot_tracking As Boolean
    Private _sales_multiple As System.Nullable(Of Integer)
    Private _bestbefore_days As System.Nullable(Of Integer)
    Private _sales_wholeqty_only As Boolean
    Private _defaultwarehouse As String
    Private _web_showprice As Boolean
    Private _available_for_order As Boolean
    Private _last_take_date As System.Nullable(Of Date)
    ''' <summary>
    ''' Starts as Nothing, like every String field in this block.
    ''' </summary>
    Private _stock_volume_discount_name As String
    Private _mastercount As System.Nullable(Of Integer)
    Private _supplier_stock_onhand As Decimal
    Private _custom_bool_1 As Boolean
    Private _custom_bool_2 As Boolean
    Private _custom_bool_3 As Boolean
    Private _colour As String
    Private _supplier_overhead_percent As Decimal
    Private _lastpurchasecostincl As Decimal
    Private _avgcostincl As Decimal
    Private _last_invoice_unitpriceincl As Decimal
    Private _allsuppliers_stock_onhand As Decimal
    Private _componentof As String
    ''' <summary>
    ''' Starts False, like every Boolean field in this block.
    ''' </summary>
    Private _is_component As Boolean

End Class
End Namespace
