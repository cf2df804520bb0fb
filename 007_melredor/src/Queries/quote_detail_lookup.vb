' Holds one row of a joined quote query and derives pricing figures from its columns. A row is
' filled either by _FromSQLReader, which finds columns through the caller's lower-case name index,
' or by _FromDictionary from a keyed map, and _ToDictionary writes the same keys back out. Both
' loaders write the backing fields directly, while the public setters compare the old and new
' values and call PropertyHasChanged only on a real change. Profit, Markup and Margin are
' recomputed on each read from costprice, quantity and linetotal_exc, and setting Markup or Margin
' writes only unitprice_exc. The column names must match across the SQL aliases, _Fields and the
' three mapping methods.
Imports System.Runtime.Serialization
Imports melredor.Entities

Namespace Queries
''' <summary>
''' A row of the quote and quote-line query joined with customer, stock, group, status and type
''' data. It has no table name and no primary key of its own.
''' </summary>
Public Class quote_detail_lookup
    Inherits DDBaseGeneric(Of quote_detail_lookup)

    ''' <summary>
    ''' The line cost is rounded to 2 places before it is subtracted, the same way Markup does it.
    ''' Keep the two in step, or Profit and Markup will disagree.
    ''' </summary>
    Public ReadOnly Property Profit As Decimal
        Get
            ' costprice and quantity are both Decimal, so their product is exact before rounding.
            ' For example, 2.345 times 2 gives 4.690, which rounds to 4.69, and with a
            ' linetotal_exc of 5.00 the profit is 0.31.
            Dim tmp_cost = AppCore.Utils.SmartRound(costprice * quantity, 2)
            ' The result is negative when the line total is below cost. When quantity is 0, the
            ' whole line total counts as profit.
            Return linetotal_exc - tmp_cost
        End Get
    End Property


    ''' <summary>
    ''' Markup is profit as a percentage of cost, rounded to 2 places.
    ''' </summary>
    Public Property Markup() As Decimal
        Get
            ' A negative quantity gives a negative cost, and the division below still works.
            ' Costprice 4.00, quantity -3 and linetotal_exc -15.00 give a cost of -12.00 and a
            ' profit of -3.00, and the markup still comes out at 25.00.
            Dim cost = AppCore.Utils.SmartRound(costprice * quantity, 2)
            ' A line total below cost gives a negative markup. A cost of 12.00 with a
            ' linetotal_exc of 9.00 gives a profit of -3.00 and a markup of -25.00.
            Dim profit = linetotal_exc - cost ' profit

            ' Decimal division by zero would throw, so a zero cost returns a fixed 100 whatever
            ' the profit is. This covers a zero costprice, a zero quantity, and a cost so small it
            ' rounds to 0.00.
            If cost = 0 Then Return 100

            ' Profit is taken as a share of the rounded line cost. For example, costprice 4.00,
            ' quantity 3 and linetotal_exc 15.00 give a cost of 12.00, a profit of 3.00, and 3 /
            ' 12 * 100 = 25.00.
            Dim markup_value = AppCore.Utils.SmartRound((profit / cost) * 100, 2)

            ' The result has no upper bound. A cost of 0.01 with a line total of 10.00 gives a
            ' profit of 9.99, and 9.99 / 0.01 * 100 = 99900.00.
            Return markup_value
        End Get
        Set(value As Decimal)
            ' Only unitprice_exc is set here. The getter reads linetotal_exc, and linetotal_exc,
            ' unitprice_inc and linetotal_inc are not touched, so reading Markup straight back
            ' returns the old figure until the line total is recomputed. The new price is built
            ' from the unit costprice, not from the cost of the whole line.
            Dim cost = costprice
            ' Markup is a percentage added on top of cost. For example, costprice 4.00 and a
            ' markup of 25 give 4.00 * 125 / 100 = 5.00. A markup of 0 prices the line at cost,
            ' and -100 prices it at zero.
            Dim newunitprice_exc = (cost * (value + 100)) / 100
            'This is to get around a floating point issue where we loose accuracy between option strict on and option strict off.
            newunitprice_exc = AppCore.Utils.SmartRound(newunitprice_exc, 2)
            ' Assigning through the property raises PropertyHasChanged only when the rounded price
            ' differs from the current one.
            unitprice_exc = newunitprice_exc
        End Set
    End Property

    ''' <summary>
    ''' Margin has no backing field. Each read recomputes Markup and passes it through
    ''' Utils.MarkupToMargin, and each write goes through Utils.MarginToMarkup and then the Markup
    ''' setter, so what both directions return depends on those two conversions.
    ''' </summary>
    Public Property Margin() As Decimal
        Get
            ' Margin is derived from Markup, so a zero cost passes the fixed 100 into the
            ' conversion.
            Return Utils.MarkupToMargin(Markup)
        End Get
        Set(value As Decimal)
            ' Setting a margin goes through the Markup setter, so it is subject to the same
            ' rounding and likewise changes only unitprice_exc.
            Markup = Utils.MarginToMarkup(value)
        End Set
    End Property

    ''' <summary>
    ''' This constant is excluded from data contract serialization, like the other double-underscore
    ''' members.
    ''' </summary>
    <IgnoreDataMember()> Public ReadOnly Property __qhash As String
        Get
            ' The value is a fixed literal, unrelated to any field of the row, so every instance
            ' returns the same text.
            Return "ef0680bda451b3eef878daa79d423be675eb5d8c"
        End Get
    End Property

    ''' <summary>
    ''' Nothing is returned because the row comes from a joined query, not a single table.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            ' This returns Nothing, while __pkcolname returns an empty string, so a caller testing
            ' the two for "absent" has to handle both forms.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            ' No field backs this property, so it takes no storage in the row and does not appear
            ' in _ToDictionary.
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' An empty name is returned to match the absent primary key.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' The empty string is a real value, not Nothing, so a test with IsNothing finds a name
            ' here while a length test finds none.
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The setter raises PropertyHasChanged only when the value really differs. Going from Nothing
    ''' to Nothing is no change, and any move between Nothing and a value is a change.
    ''' </summary>
    <DataMember()> Public Overridable Property quoteno As Nullable(Of Int32)
        Get
            Return _quoteno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            Dim changed As Boolean = False
            ' For strings the Nothing branch is needed because calling Equals on a Nothing string
            ' throws NullReferenceException. The Nullable fields use the same shape. When value
            ' holds a number, Equals boxes _quoteno, so an empty field compares as Nothing and
            ' differs from any number, while 5 against a stored 5 is no change.
            If value Is Nothing Then
                If _quoteno IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_quoteno) Then
                changed = True
            End If
            ' The field is written before PropertyHasChanged is called, so a handler that reads
            ' quoteno during the notification sees the new number.
            If changed Then
                _quoteno = value
                PropertyHasChanged("quoteno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The field starts empty, so a new row reports Nothing until it is loaded or set.
    ''' </summary>
    Private _quoteno As Nullable(Of Int32)

    ''' <summary>
    ''' String.Equals compares ordinally and is case-sensitive, so a change in letter case alone
    ''' counts as a change and raises PropertyHasChanged.
    ''' </summary>
    <DataMember()> Public Overridable Property custcode As String
        Get
            ' Through __SQL_Select_All this is never Nothing, because the coalesce supplies
            ' '[Cash]'. Nothing appears only on a new row, or on one filled from a dictionary that
            ' leaves the key out or holds DBNull for it.
            Return _custcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_custcode) Then
                changed = True
            End If
            If changed Then
                _custcode = value
                PropertyHasChanged("custcode")
            End If
        End Set
    End Property
    Private _custcode As String

    ''' <summary>
    ''' Each column has its own coalesce, so a matched customer with no name still reads '[Cash]'
    ''' here while custcode holds the real code.
    ''' </summary>
    <DataMember()> Public Overridable Property custname As String
        Get
            Return _custname
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custname IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_custname) Then
                changed = True
            End If
            If changed Then
                _custname = value
                PropertyHasChanged("custname")
            End If
        End Set
    End Property
    Private _custname As String

    ''' <summary>
    ''' NAMEREGISTERED has no fallback, so this can be Nothing even when custname holds a real name.
    ''' </summary>
    <DataMember()> Public Overridable Property custnamereg As String
        Get
            Return _custnamereg
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custnamereg IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_custnamereg) Then
                changed = True
            End If
            If changed Then
                _custnamereg = value
                PropertyHasChanged("custnamereg")
            End If
        End Set
    End Property
    Private _custnamereg As String

    <DataMember()> Public Overridable Property customer_pricelevel As Nullable(Of Int32)
        Get
            Return _customer_pricelevel
        End Get
        Set(ByVal value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _customer_pricelevel IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_customer_pricelevel) Then
                changed = True
            End If
            If changed Then
                _customer_pricelevel = value
                PropertyHasChanged("customer_pricelevel")
            End If
        End Set
    End Property
    Private _customer_pricelevel As Nullable(Of Int32)

    ''' <summary>
    ''' A Boolean has no empty state, so a plain inequality test is enough here.
    ''' </summary>
    <DataMember()> Public Overridable Property completed As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _completed <> value Then changed = True
            If changed Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property
    Private _completed As Boolean

    ''' <summary>
    ''' The description comes from the detail line, so it is Nothing on the single row of a quote
    ''' that has no lines.
    ''' </summary>
    <DataMember()> Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String

    ''' <summary>
    ''' Decimal comparison ignores scale, so setting 1.00 over 1.0 counts as no change. Nothing is
    ''' raised, and the old scale is kept.
    ''' </summary>
    <DataMember()> Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Setting quantity leaves linetotal_exc as it is, so Profit and Markup set the new
            ' quantity against the old line total. At costprice 4.00 and linetotal_exc 15.00,
            ' moving quantity from 3 to 6 changes the markup from 25.00 to -37.50.
            If _quantity <> value Then changed = True
            If changed Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The field starts at 0, so a new row has a cost of 0 and Markup returns 100 until quantity
    ''' and costprice are set.
    ''' </summary>
    Private _quantity As Decimal

    <DataMember()> Public Overridable Property unitprice_exc As Decimal
        Get
            Return _unitprice_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Neither Profit nor the Markup getter reads unitprice_exc, so changing it leaves both
            ' figures where they were until linetotal_exc is updated.
            If _unitprice_exc <> value Then changed = True
            If changed Then
                _unitprice_exc = value
                PropertyHasChanged("unitprice_exc")
            End If
        End Set
    End Property
    Private _unitprice_exc As Decimal

    ''' <summary>
    ''' Nothing here ties this value to unitprice_exc. Each price is stored and compared on its own.
    ''' </summary>
    <DataMember()> Public Overridable Property unitprice_inc As Decimal
        Get
            Return _unitprice_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _unitprice_inc <> value Then changed = True
            If changed Then
                _unitprice_inc = value
                PropertyHasChanged("unitprice_inc")
            End If
        End Set
    End Property
    Private _unitprice_inc As Decimal

    ''' <summary>
    ''' This is the revenue side of Profit and Markup, which both read it fresh on each access. With
    ''' costprice 4.00 and quantity 3, setting 18.00 moves the markup from 25.00 to 50.00 and the
    ''' profit from 3.00 to 6.00.
    ''' </summary>
    <DataMember()> Public Overridable Property linetotal_exc As Decimal
        Get
            Return _linetotal_exc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _linetotal_exc <> value Then changed = True
            If changed Then
                _linetotal_exc = value
                PropertyHasChanged("linetotal_exc")
            End If
        End Set
    End Property
    Private _linetotal_exc As Decimal

    ''' <summary>
    ''' Profit and Markup use only the figures that exclude tax, so this field plays no part in
    ''' them.
    ''' </summary>
    <DataMember()> Public Overridable Property linetotal_inc As Decimal
        Get
            Return _linetotal_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _linetotal_inc <> value Then changed = True
            If changed Then
                _linetotal_inc = value
                PropertyHasChanged("linetotal_inc")
            End If
        End Set
    End Property
    Private _linetotal_inc As Decimal

    ''' <summary>
    ''' The lookup code is read from the detail row, not the stock record, so it can be present even
    ''' when the line's stock number finds no stock item.
    ''' </summary>
    <DataMember()> Public Overridable Property lookupcode As String
        Get
            Return _lookupcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _lookupcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_lookupcode) Then
                changed = True
            End If
            If changed Then
                _lookupcode = value
                PropertyHasChanged("lookupcode")
            End If
        End Set
    End Property
    Private _lookupcode As String

    ''' <summary>
    ''' The unit name comes from STOCK_UNIT_PRICE through the line's STOCK_UNIT, so it is Nothing
    ''' when no unit price record matches.
    ''' </summary>
    <DataMember()> Public Overridable Property unit_name As String
        Get
            Return _unit_name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _unit_name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_unit_name) Then
                changed = True
            End If
            If changed Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property
    Private _unit_name As String

    ''' <summary>
    ''' This flag belongs to the single line, while quotewon repeats the quote's own flag on every
    ''' line of that quote, so the two can differ on the same row.
    ''' </summary>
    <DataMember()> Public Overridable Property detailwon As Boolean
        Get
            Return _detailwon
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _detailwon <> value Then changed = True
            If changed Then
                _detailwon = value
                PropertyHasChanged("detailwon")
            End If
        End Set
    End Property
    Private _detailwon As Boolean

    <DataMember()> Public Overridable Property quotewon As Boolean
        Get
            Return _quotewon
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _quotewon <> value Then changed = True
            If changed Then
                _quotewon = value
                PropertyHasChanged("quotewon")
            End If
        End Set
    End Property
    Private _quotewon As Boolean

    ''' <summary>
    ''' The number is taken from QUOTE, not from the customer record, so it can hold a value even
    ''' when custcode reads '[Cash]' because no customer matched.
    ''' </summary>
    <DataMember()> Public Overridable Property custno As Nullable(Of Int32)
        Get
            Return _custno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custno IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_custno) Then
                changed = True
            End If
            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property
    Private _custno As Nullable(Of Int32)

    <DataMember()> Public Overridable Property datequote As Nullable(Of DateTime)
        Get
            Return _datequote
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            ' DateTime.Equals compares ticks only, so a value that differs just in Kind counts as
            ' no change, and the old Kind is kept.
            If value Is Nothing Then
                If _datequote IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_datequote) Then
                changed = True
            End If
            If changed Then
                _datequote = value
                PropertyHasChanged("datequote")
            End If
        End Set
    End Property
    Private _datequote As Nullable(Of DateTime)

    ''' <summary>
    ''' Nothing here keeps this date in line with the completed flag, and each is stored and
    ''' compared on its own.
    ''' </summary>
    <DataMember()> Public Overridable Property datecompleted As Nullable(Of DateTime)
        Get
            Return _datecompleted
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _datecompleted IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_datecompleted) Then
                changed = True
            End If
            If changed Then
                _datecompleted = value
                PropertyHasChanged("datecompleted")
            End If
        End Set
    End Property
    Private _datecompleted As Nullable(Of DateTime)

    <DataMember()> Public Overridable Property datefollowup As Nullable(Of DateTime)
        Get
            Return _datefollowup
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _datefollowup IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_datefollowup) Then
                changed = True
            End If
            If changed Then
                _datefollowup = value
                PropertyHasChanged("datefollowup")
            End If
        End Set
    End Property
    Private _datefollowup As Nullable(Of DateTime)

    ''' <summary>
    ''' This is a per-unit cost. Profit and Markup multiply it by quantity, while the Markup setter
    ''' uses it alone as the base for the new unit price. Changing it raises a notification for
    ''' costprice only, not for the derived figures.
    ''' </summary>
    <DataMember()> Public Overridable Property costprice As Decimal
        Get
            Return _costprice
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _costprice <> value Then changed = True
            If changed Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If
        End Set
    End Property
    Private _costprice As Decimal

    ''' <summary>
    ''' The group is Nothing when the line has no stock item, or when the stock item's GROUPNO finds
    ''' no group row.
    ''' </summary>
    <DataMember()> Public Overridable Property stgroup As String
        Get
            Return _stgroup
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stgroup IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_stgroup) Then
                changed = True
            End If
            If changed Then
                _stgroup = value
                PropertyHasChanged("stgroup")
            End If
        End Set
    End Property
    Private _stgroup As String

    ''' <summary>
    ''' This comes from the same group row as stgroup, so both are Nothing when the join finds no
    ''' group.
    ''' </summary>
    <DataMember()> Public Overridable Property root_stgroup As String
        Get
            Return _root_stgroup
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _root_stgroup IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_root_stgroup) Then
                changed = True
            End If
            If changed Then
                _root_stgroup = value
                PropertyHasChanged("root_stgroup")
            End If
        End Set
    End Property
    Private _root_stgroup As String

    ''' <summary>
    ''' A line with no stock item brings back NULL here, and both loaders turn it into False, so
    ''' such a line reads as not discontinued.
    ''' </summary>
    <DataMember()> Public Overridable Property is_discontinued As Boolean
        Get
            Return _is_discontinued
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_discontinued <> value Then changed = True
            If changed Then
                _is_discontinued = value
                PropertyHasChanged("is_discontinued")
            End If
        End Set
    End Property
    Private _is_discontinued As Boolean

    <DataMember()> Public Overridable Property contact As String
        Get
            Return _contact
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _contact IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_contact) Then
                changed = True
            End If
            If changed Then
                _contact = value
                PropertyHasChanged("contact")
            End If
        End Set
    End Property
    Private _contact As String

    ''' <summary>
    ''' The status is Nothing when the quote's STATUSNO finds no row in QUOTESTATUS.
    ''' </summary>
    <DataMember()> Public Overridable Property quote_status_description As String
        Get
            Return _quote_status_description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _quote_status_description IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_quote_status_description) Then
                changed = True
            End If
            If changed Then
                _quote_status_description = value
                PropertyHasChanged("quote_status_description")
            End If
        End Set
    End Property
    Private _quote_status_description As String

    ''' <summary>
    ''' The type is Nothing when the quote's TYPENO finds no row in QUOTETYPE.
    ''' </summary>
    <DataMember()> Public Overridable Property quote_type_description As String
        Get
            Return _quote_type_description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _quote_type_description IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_quote_type_description) Then
                changed = True
            End If
            If changed Then
                _quote_type_description = value
                PropertyHasChanged("quote_type_description")
            End If
        End Set
    End Property
    Private _quote_type_description As String

    ''' <summary>
    ''' The keys and types here must stay in step with _FromDictionary, _ToDictionary,
    ''' _FromSQLReader and the column aliases in the SQL, with one entry per column, 27 in all.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity equals the number of entries, so the dictionary does not need to grow while
        ' it is filled.
        Dim result As New Dictionary(Of String, Type)(27)
        ' The Nullable types mark the columns that can come back empty. The Decimal and Boolean
        ' columns are declared non-nullable even though the left joins can return NULL for them,
        ' and the loaders store their defaults in that case.
        result("quoteno") = GetType(Nullable(Of Int32))
        result("custcode") = GetType(String)
        result("custname") = GetType(String)
        result("custnamereg") = GetType(String)
        result("customer_pricelevel") = GetType(Nullable(Of Int32))
        result("completed") = GetType(Boolean)
        result("description") = GetType(String)
        result("quantity") = GetType(Decimal)
        result("unitprice_exc") = GetType(Decimal)
        result("unitprice_inc") = GetType(Decimal)
        result("linetotal_exc") = GetType(Decimal)
        result("linetotal_inc") = GetType(Decimal)
        result("lookupcode") = GetType(String)
        result("unit_name") = GetType(String)
        result("detailwon") = GetType(Boolean)
        result("quotewon") = GetType(Boolean)
        result("custno") = GetType(Nullable(Of Int32))
        result("datequote") = GetType(Nullable(Of DateTime))
        result("datecompleted") = GetType(Nullable(Of DateTime))
        result("datefollowup") = GetType(Nullable(Of DateTime))
        result("costprice") = GetType(Decimal)
        result("stgroup") = GetType(String)
        result("root_stgroup") = GetType(String)
        result("is_discontinued") = GetType(Boolean)
        result("contact") = GetType(String)
        result("quote_status_description") = GetType(String)
        result("quote_type_description") = GetType(String)
        Return result
    End Function

    ''' <summary>
    ''' This writes the backing fields directly, so no PropertyHasChanged is raised while loading.
    ''' Keys absent from dict leave the current value in place, and DBNull clears the field.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' tempkey is shared by every lookup, but each assignment sits inside its own successful
        ' TryGetValue, so a value left from an earlier key is never written into a later field.
        Dim tempkey As Object = Nothing
        If dict.TryGetValue("quoteno", tempkey) Then
            ' DBNull.Value is a single shared instance, so a reference test is enough. A plain
            ' Nothing in the dictionary skips this branch, and CType turns it into an empty or
            ' default value instead.
            If (tempkey Is System.DBNull.Value) Then
                _quoteno = Nothing
            Else
                ' CType converts the boxed value, so the dictionary must hold something
                ' convertible to Int32.
                _quoteno = CType(tempkey, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("custcode", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _custcode = Nothing
            Else
                ' CType from Object to String goes through the VB runtime conversion, so a boxed
                ' number becomes its text rather than failing.
                _custcode = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("custname", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _custname = Nothing
            Else
                _custname = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("custnamereg", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _custnamereg = Nothing
            Else
                _custnamereg = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("customer_pricelevel", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _customer_pricelevel = Nothing
            Else
                _customer_pricelevel = CType(tempkey, Nullable(Of Int32))
            End If
        End If
        ' For value-type fields, assigning Nothing stores the default, so a DBNull completed
        ' becomes False rather than unknown.
        If dict.TryGetValue("completed", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _completed = Nothing
            Else
                ' CType from Object also accepts a boxed number here, and reads any non-zero value
                ' as True.
                _completed = CType(tempkey, Boolean)
            End If
        End If
        If dict.TryGetValue("description", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _description = Nothing
            Else
                _description = CType(tempkey, String)
            End If
        End If
        ' A DBNull quantity loads as 0, which makes the cost 0 in Profit and Markup.
        If dict.TryGetValue("quantity", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _quantity = Nothing
            Else
                ' A boxed Integer or Double converts as well, since CType from Object uses the
                ' runtime's Decimal conversion.
                _quantity = CType(tempkey, Decimal)
            End If
        End If
        If dict.TryGetValue("unitprice_exc", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _unitprice_exc = Nothing
            Else
                _unitprice_exc = CType(tempkey, Decimal)
            End If
        End If
        If dict.TryGetValue("unitprice_inc", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _unitprice_inc = Nothing
            Else
                _unitprice_inc = CType(tempkey, Decimal)
            End If
        End If
        If dict.TryGetValue("linetotal_exc", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                ' A DBNull line total loads as 0, so Profit becomes minus the cost. With costprice
                ' 4.00 and quantity 3, Profit is -12.00.
                _linetotal_exc = Nothing
            Else
                _linetotal_exc = CType(tempkey, Decimal)
            End If
        End If
        If dict.TryGetValue("linetotal_inc", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _linetotal_inc = Nothing
            Else
                _linetotal_inc = CType(tempkey, Decimal)
            End If
        End If
        If dict.TryGetValue("lookupcode", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _lookupcode = Nothing
            Else
                _lookupcode = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("unit_name", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _unit_name = Nothing
            Else
                _unit_name = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("detailwon", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _detailwon = Nothing
            Else
                _detailwon = CType(tempkey, Boolean)
            End If
        End If
        If dict.TryGetValue("quotewon", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _quotewon = Nothing
            Else
                _quotewon = CType(tempkey, Boolean)
            End If
        End If
        If dict.TryGetValue("custno", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _custno = Nothing
            Else
                _custno = CType(tempkey, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("datequote", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _datequote = Nothing
            Else
                _datequote = CType(tempkey, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("datecompleted", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _datecompleted = Nothing
            Else
                _datecompleted = CType(tempkey, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("datefollowup", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _datefollowup = Nothing
            Else
                _datefollowup = CType(tempkey, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("costprice", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _costprice = Nothing
            Else
                ' A DBNull cost loads as 0, which sends Markup into its fixed 100 branch and makes
                ' the whole line total count as profit.
                _costprice = CType(tempkey, Decimal)
            End If
        End If
        If dict.TryGetValue("stgroup", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _stgroup = Nothing
            Else
                _stgroup = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("root_stgroup", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _root_stgroup = Nothing
            Else
                _root_stgroup = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("is_discontinued", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _is_discontinued = Nothing
            Else
                _is_discontinued = CType(tempkey, Boolean)
            End If
        End If
        If dict.TryGetValue("contact", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _contact = Nothing
            Else
                _contact = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("quote_status_description", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _quote_status_description = Nothing
            Else
                _quote_status_description = CType(tempkey, String)
            End If
        End If
        If dict.TryGetValue("quote_type_description", tempkey) Then
            If (tempkey Is System.DBNull.Value) Then
                _quote_type_description = Nothing
            Else
                _quote_type_description = CType(tempkey, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty nullable fields go out as Nothing, not DBNull. Feeding this dictionary back into
    ''' _FromDictionary still works, because CType(Nothing, ...) yields the same defaults. The
    ''' capacity of 27 matches the number of columns.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' A Nullable that holds a value boxes as its underlying type, so quoteno goes in as a
        ' plain Integer and datequote as a DateTime, and the CType calls in _FromDictionary read
        ' them back directly.
        Dim result As New Dictionary(Of String, Object)(27)
        result("quoteno") = _quoteno
        result("custcode") = _custcode
        result("custname") = _custname
        result("custnamereg") = _custnamereg
        result("customer_pricelevel") = _customer_pricelevel
        ' Non-nullable fields always go out as values. A row that loaded a NULL completed writes
        ' False here, and the original NULL cannot be told apart from a stored False.
        result("completed") = _completed
        result("description") = _description
        result("quantity") = _quantity
        result("unitprice_exc") = _unitprice_exc
        result("unitprice_inc") = _unitprice_inc
        result("linetotal_exc") = _linetotal_exc
        result("linetotal_inc") = _linetotal_inc
        result("lookupcode") = _lookupcode
        result("unit_name") = _unit_name
        result("detailwon") = _detailwon
        result("quotewon") = _quotewon
        result("custno") = _custno
        result("datequote") = _datequote
        result("datecompleted") = _datecompleted
        result("datefollowup") = _datefollowup
        result("costprice") = _costprice
        result("stgroup") = _stgroup
        result("root_stgroup") = _root_stgroup
        result("is_discontinued") = _is_discontinued
        result("contact") = _contact
        result("quote_status_description") = _quote_status_description
        result("quote_type_description") = _quote_type_description
        Return result
    End Function

    ''' <summary>
    ''' The keys are looked up in lower case. Firebird reports unquoted aliases in upper case, so
    ''' colidx has to resolve these names to the right ordinals. A column missing from colidx leaves
    ''' its field unchanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' tempidx is read only after TryGetValue has succeeded, so its starting 0 never selects a
        ' column.
        Dim tempidx As Integer = 0
        If colidx.TryGetValue("quoteno", tempidx) Then
            ' The null test must come before the typed getter, because the typed getters do not
            ' return Nothing for a NULL column.
            If (reader.IsDBNull(tempidx)) Then
                _quoteno = Nothing
            Else
                ' The typed getters require the column's provider type to match, and a mismatch
                ' throws InvalidCastException.
                _quoteno = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("custcode", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _custcode = Nothing
            Else
                _custcode = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("custname", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _custname = Nothing
            Else
                _custname = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("custnamereg", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _custnamereg = Nothing
            Else
                _custnamereg = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("customer_pricelevel", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _customer_pricelevel = Nothing
            Else
                _customer_pricelevel = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("completed", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _completed = Nothing
            Else
                _completed = reader.GetBoolean(tempidx)
            End If
        End If
        If colidx.TryGetValue("description", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _description = Nothing
            Else
                _description = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("quantity", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _quantity = Nothing
            Else
                _quantity = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("unitprice_exc", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _unitprice_exc = Nothing
            Else
                _unitprice_exc = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("unitprice_inc", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _unitprice_inc = Nothing
            Else
                _unitprice_inc = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("linetotal_exc", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _linetotal_exc = Nothing
            Else
                _linetotal_exc = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("linetotal_inc", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _linetotal_inc = Nothing
            Else
                _linetotal_inc = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("lookupcode", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _lookupcode = Nothing
            Else
                _lookupcode = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("unit_name", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _unit_name = Nothing
            Else
                _unit_name = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("detailwon", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _detailwon = Nothing
            Else
                _detailwon = reader.GetBoolean(tempidx)
            End If
        End If
        If colidx.TryGetValue("quotewon", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _quotewon = Nothing
            Else
                _quotewon = reader.GetBoolean(tempidx)
            End If
        End If
        If colidx.TryGetValue("custno", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("datequote", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _datequote = Nothing
            Else
                ' GetDateTime returns whatever Kind the provider supplies, and the value is stored
                ' without any conversion.
                _datequote = reader.GetDateTime(tempidx)
            End If
        End If
        If colidx.TryGetValue("datecompleted", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _datecompleted = Nothing
            Else
                _datecompleted = reader.GetDateTime(tempidx)
            End If
        End If
        If colidx.TryGetValue("datefollowup", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _datefollowup = Nothing
            Else
                _datefollowup = reader.GetDateTime(tempidx)
            End If
        End If
        If colidx.TryGetValue("costprice", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _costprice = Nothing
            Else
                _costprice = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("stgroup", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _stgroup = Nothing
            Else
                _stgroup = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("root_stgroup", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _root_stgroup = Nothing
            Else
                _root_stgroup = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("is_discontinued", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _is_discontinued = Nothing
            Else
                _is_discontinued = reader.GetBoolean(tempidx)
            End If
        End If
        If colidx.TryGetValue("contact", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _contact = Nothing
            Else
                _contact = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("quote_status_description", tempidx) Then
            If (reader.IsDBNull(tempidx)) Then
                _quote_status_description = Nothing
            Else
                _quote_status_description = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("quote_type_description", tempidx) Then
            ' Each of these description columns may be NULL from its left join, and this branch
            ' leaves a Nothing string rather than an empty one.
            If (reader.IsDBNull(tempidx)) Then
                _quote_type_description = Nothing
            Else
                _quote_type_description = reader.GetString(tempidx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each row is one quote line, or one bare row for a quote with no lines, so quote-level fields
    ''' such as datequote and contact repeat on every line of a quote. Adding up those fields across
    ''' rows counts each quote once per line.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' QUOTE drives the query and every other table is left joined. A quote with no detail
            ' lines still yields one row, with the detail columns NULL, so quantity, prices and
            ' costprice load as 0 and Markup reports 100. When CUSTNO has no DBMASTER match, the
            ' code and name fall back to '[Cash]', while CustNameReg and customer_pricelevel stay
            ' NULL. STGROUPS hangs off STMASTER, so a line with no stock item also has no group.
            Dim result = <sql><![CDATA[SELECT
  QUOTE.QUOTENO,
  coalesce(DBMASTER.DBCODE,'[Cash]') as CustCode,
  coalesce(DBMASTER.NAME,'[Cash]') as CustName,
  DBMASTER.NAMEREGISTERED as CustNameReg,
  DBMASTER.PRICELEVEL as customer_pricelevel,
  QUOTE.COMPLETED,
  QUOTEDETAIL.DESCRIPTION,
  QUOTEDETAIL.QUANTITY,
  QUOTEDETAIL.UNITPRICE_EXC,
  QUOTEDETAIL.UNITPRICE_INC,
  QUOTEDETAIL.LINETOTAL_EXC,
  QUOTEDETAIL.LINETOTAL_INC,
  QUOTEDETAIL.LOOKUPCODE,
  STOCK_UNIT_PRICE.UNIT_NAME,
  QUOTEDETAIL.IS_WON as DetailWon,
  QUOTE.IS_WON AS QuoteWon,
  QUOTE.CUSTNO,
  QUOTE.DATEQUOTE,
  QUOTE.DATECOMPLETED,
  QUOTE.DATEFOLLOWUP,
  QUOTEDETAIL.COSTPRICE,
  STGROUPS.DISPLAY_TEXT AS stgroup,
  STGROUPS.ROOT_DISPLAY_TEXT AS root_stgroup,
  STMASTER.IS_DISCONTINUED,
  QUOTE.CONTACT,
  QUOTESTATUS.STATUSDESCRIPTION as quote_status_description,
  QUOTETYPE.TYPEDESCRIPTION as quote_type_description
FROM
  QUOTE
  LEFT JOIN QUOTEDETAIL ON QUOTEDETAIL.QUOTENO = QUOTE.QUOTENO
  LEFT JOIN STMASTER ON QUOTEDETAIL.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STOCK_UNIT_PRICE ON QUOTEDETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
  LEFT JOIN DBMASTER ON QUOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  left join QUOTESTATUS on (QUOTE.STATUSNO = QUOTESTATUS.STATUSNO)
  left join QUOTETYPE on (QUOTE.TYPENO = QUOTETYPE.TYPENO)]]></sql>
            ' Value strips the XML wrapper. The CDATA section lets the SQL hold characters that
            ' would otherwise need escaping as XML.
            Return result.Value
        End Get
    End Property

    ''' <summary>
    ''' The count covers joined rows, not quotes. A quote with three lines counts as 3, and a quote
    ''' with none counts as 1.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' This must wrap exactly the same select as __SQL_Select_All so the count matches the
            ' rows listed. Any change to the joins there must be copied here.
            Dim result = <sql><![CDATA[SELECT count(*) FROM (SELECT
  QUOTE.QUOTENO,
  coalesce(DBMASTER.DBCODE,'[Cash]') as CustCode,
  coalesce(DBMASTER.NAME,'[Cash]') as CustName,
  DBMASTER.NAMEREGISTERED as CustNameReg,
  DBMASTER.PRICELEVEL as customer_pricelevel,
  QUOTE.COMPLETED,
  QUOTEDETAIL.DESCRIPTION,
  QUOTEDETAIL.QUANTITY,
  QUOTEDETAIL.UNITPRICE_EXC,
  QUOTEDETAIL.UNITPRICE_INC,
  QUOTEDETAIL.LINETOTAL_EXC,
  QUOTEDETAIL.LINETOTAL_INC,
  QUOTEDETAIL.LOOKUPCODE,
  STOCK_UNIT_PRICE.UNIT_NAME,
  QUOTEDETAIL.IS_WON as DetailWon,
  QUOTE.IS_WON AS QuoteWon,
  QUOTE.CUSTNO,
  QUOTE.DATEQUOTE,
  QUOTE.DATECOMPLETED,
  QUOTE.DATEFOLLOWUP,
  QUOTEDETAIL.COSTPRICE,
  STGROUPS.DISPLAY_TEXT AS stgroup,
  STGROUPS.ROOT_DISPLAY_TEXT AS root_stgroup,
  STMASTER.IS_DISCONTINUED,
  QUOTE.CONTACT,
  QUOTESTATUS.STATUSDESCRIPTION as quote_status_description,
  QUOTETYPE.TYPEDESCRIPTION as quote_type_description
FROM
  QUOTE
  LEFT JOIN QUOTEDETAIL ON QUOTEDETAIL.QUOTENO = QUOTE.QUOTENO
  LEFT JOIN STMASTER ON QUOTEDETAIL.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STOCK_UNIT_PRICE ON QUOTEDETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
  LEFT JOIN DBMASTER ON QUOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  left join QUOTESTATUS on (QUOTE.STATUSNO = QUOTESTATUS.STATUSNO)
  left join QUOTETYPE on (QUOTE.TYPENO = QUOTETYPE.TYPENO))]]></sql>
            ' Neither query has a WHERE or ORDER BY, so this count covers every quote line the
            ' joins produce across the whole database.
            Return result.Value
        End Get
    End Property

End Class
End Namespace
