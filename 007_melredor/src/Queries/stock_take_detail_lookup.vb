' Represents one row of a stock-take report that joins each stock take detail with its take, the
' employees who created and posted that take, and its warehouse. Rows come from the text of
' __SQL_Select_All and are loaded in one of two ways: _FromSQLReader reads typed values by column
' ordinal, and _FromDictionary converts boxed values. Both loaders write the private backing
' fields directly, so loading raises no change notices. After loading, each public setter stores a
' new value and calls PropertyHasChanged only when that value differs from the current one.
' _ToDictionary exports the same 34 backing fields, and QtyDiff and Amount are worked out from the
' current quantities and cost each time they are read.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' One stock take detail row joined with its take's dates, description, status, warehouse and audit
''' number, plus the employee codes of whoever created and posted the take. It is filled from
''' __SQL_Select_All through the reader or dictionary loaders.
''' </summary>
Public Class stock_take_detail_lookup
Inherits DDBaseGeneric(Of stock_take_detail_lookup)

''' <summary>
''' Positive means more was counted than was on hand, negative means less. For example, counted 8
''' with onhand 10 gives -2.
''' </summary>
Public Overridable ReadOnly Property QtyDiff() As Decimal
Get
    ' Reads through the counted and onhand properties rather than the fields, so a subclass that
    ' overrides either one changes this result. Nothing is cached: setting counted from 8 to 12
    ' with onhand 10 moves the result from -2 to 2 on the next read.
    Return counted - onhand
End Get
End Property
''' <summary>
''' Priced with costprice, not costextend. For example, QtyDiff -2 at costprice 4.50 gives -9.00.
''' </summary>
Public Overridable ReadOnly Property Amount() As Decimal
Get
    ' Reads QtyDiff, so it follows counted, onhand and costprice and keeps no stored copy. Decimal
    ' multiplication keeps the scale of both operands, so QtyDiff 2.5 at costprice 4.10 gives
    ' 10.250. A product beyond the Decimal range throws OverflowException instead of wrapping.
    Return QtyDiff * costprice
End Get
End Property


    ''' <summary>
    ''' A fixed text value. IgnoreDataMember keeps it, like the other __ members, out of the
    ''' data-contract serialized form.
    ''' </summary>
    <IgnoreDataMember()>
    Public ReadOnly Property __qhash As String
        Get
            Return "01c1c447740014e1fcd08e1831a881a7d2a5be89"
        End Get
    End Property

    ''' <summary>
    ''' Nothing, because the rows come from a multi-table join rather than one table.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' There is no key. The getter always returns Nothing and the setter discards what it is given.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' No primary-key column is named, which is consistent with __primarykey.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' DataMember on each property puts it into the data-contract form. A data-contract
    ''' deserializer assigns members through these setters, so change notices can fire during
    ''' deserialization, which does not happen with the two loaders below.
    ''' </summary>
    <DataMember()>
    Public Overridable Property takedetailno() As Integer?
    Get
        Return _takedetailno
    End Get
    Set(value As Integer?)
        ' A change notice is raised only when the value differs. Going from a value to Nothing or
        ' from Nothing to a value counts as a change, while assigning the current value again
        ' raises nothing.
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _takedetailno.HasValue Then mustSet = True
        Else
            ' Nullable Equals boxes _takedetailno, and when the field holds no value the box is
            ' Nothing and Equals returns False. So 5 over an empty field is a change, while 5 over
            ' 5 is not.
            If Not value.Equals(_takedetailno) Then mustSet = True
        End If
        If mustSet Then
            ' Value and value name the same setter parameter, because Visual Basic identifiers
            ' ignore case.
            _takedetailno = Value
            ' The field is written before PropertyHasChanged is called, so a handler that reads
            ' takedetailno sees the new value.
            PropertyHasChanged("takedetailno")
        End If
    End Set
End Property
''' <summary>
''' Only this property's setter and the three loaders write this field. The loaders bypass the
''' setter and its change check.
''' </summary>
Private _takedetailno As Integer?

    <DataMember()>
    Public Overridable Property counted() As Decimal
    Get
        Return _counted
    End Get
    Set(value As Decimal)
        ' Decimal = compares numerically, so 1.0 and 1.00 count as equal. Assigning 1.00 over 1.0
        ' keeps the old field and raises no event.
        Dim mustSet As Boolean = False
        If Not _counted = value Then mustSet = True
        If mustSet Then
            _counted = Value
            PropertyHasChanged("counted")
        End If
    End Set
End Property
''' <summary>
''' QtyDiff reads this value, and Amount reads QtyDiff, so a change here moves both on their next
''' read. The setter names only counted in its notice, not QtyDiff or Amount.
''' </summary>
Private _counted As Decimal

    <DataMember()>
    Public Overridable Property onhand() As Decimal
    Get
        Return _onhand
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        ' A new onhand changes QtyDiff in the opposite direction: raising onhand from 10 to 11
        ' with counted 8 turns QtyDiff from -2 to -3, and Amount at costprice 4.50 from -9.00 to
        ' -13.50.
        If Not _onhand = value Then mustSet = True
        If mustSet Then
            _onhand = Value
            PropertyHasChanged("onhand")
        End If
    End Set
End Property
Private _onhand As Decimal

    <DataMember()>
    Public Overridable Property stockno() As Integer?
    Get
        Return _stockno
    End Get
    Set(value As Integer?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _stockno.HasValue Then mustSet = True
        Else
            ' Uses the same null-aware check as takedetailno. An empty value replaces a filled
            ' field, and a filled value replaces an empty or different one.
            If Not value.Equals(_stockno) Then mustSet = True
        End If
        If mustSet Then
            _stockno = Value
            PropertyHasChanged("stockno")
        End If
    End Set
End Property
Private _stockno As Integer?

    ''' <summary>
    ''' The detail's TAKENO column is the key that __SQL_Select_All joins STOCK_TAKE on. The take
    ''' columns further down therefore describe the take with this number, or are empty when no take
    ''' matches.
    ''' </summary>
    <DataMember()>
    Public Overridable Property takeno() As Integer?
    Get
        Return _takeno
    End Get
    Set(value As Integer?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _takeno.HasValue Then mustSet = True
        Else
            If Not value.Equals(_takeno) Then mustSet = True
        End If
        If mustSet Then
            _takeno = Value
            PropertyHasChanged("takeno")
        End If
    End Set
End Property
Private _takeno As Integer?

    <DataMember()>
    Public Overridable Property unitno() As Integer?
    Get
        Return _unitno
    End Get
    Set(value As Integer?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _unitno.HasValue Then mustSet = True
        Else
            If Not value.Equals(_unitno) Then mustSet = True
        End If
        If mustSet Then
            _unitno = Value
            PropertyHasChanged("unitno")
        End If
    End Set
End Property
Private _unitno As Integer?

    <DataMember()>
    Public Overridable Property lotno() As Integer?
    Get
        Return _lotno
    End Get
    Set(value As Integer?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _lotno.HasValue Then mustSet = True
        Else
            If Not value.Equals(_lotno) Then mustSet = True
        End If
        If mustSet Then
            _lotno = Value
            PropertyHasChanged("lotno")
        End If
    End Set
End Property
Private _lotno As Integer?

    <DataMember()>
    Public Overridable Property stockcode() As String
    Get
        Return _stockcode
    End Get
    Set(value As String)
        ' String Equals is ordinal and case-sensitive, so "abc" to "ABC" raises a change. Nothing
        ' and "" are also treated as different values.
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _stockcode IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_stockcode) Then mustSet = True
        End If
        If mustSet Then
            _stockcode = Value
            PropertyHasChanged("stockcode")
        End If
    End Set
End Property
Private _stockcode As String

    <DataMember()>
    Public Overridable Property description() As String
    Get
        Return _description
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _description IsNot Nothing Then mustSet = True
        Else
            ' The select renames STOCK_TAKE.DESCRIPTION to take_description, so this field never
            ' receives the take's description, only a result column that is itself named
            ' description.
            If Not value.Equals(_description) Then mustSet = True
        End If
        If mustSet Then
            _description = Value
            PropertyHasChanged("description")
        End If
    End Set
End Property
Private _description As String

    <DataMember()>
    Public Overridable Property barcode() As String
    Get
        Return _barcode
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _barcode IsNot Nothing Then mustSet = True
        Else
            ' Compared with ordinal, case-sensitive Equals like stockcode, so a barcode that
            ' differs only in letter case counts as a new value and raises a notice.
            If Not value.Equals(_barcode) Then mustSet = True
        End If
        If mustSet Then
            _barcode = Value
            PropertyHasChanged("barcode")
        End If
    End Set
End Property
Private _barcode As String

    ''' <summary>
    ''' Kept exactly as loaded or set. No member here recomputes it from the quantity or cost
    ''' fields.
    ''' </summary>
    <DataMember()>
    Public Overridable Property costextend() As Decimal
    Get
        Return _costextend
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _costextend = value Then mustSet = True
        If mustSet Then
            _costextend = Value
            PropertyHasChanged("costextend")
        End If
    End Set
End Property
Private _costextend As Decimal

    <DataMember()>
    Public Overridable Property pr10inc() As Decimal
    Get
        Return _pr10inc
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _pr10inc = value Then mustSet = True
        If mustSet Then
            _pr10inc = Value
            PropertyHasChanged("pr10inc")
        End If
    End Set
End Property
Private _pr10inc As Decimal

    <DataMember()>
    Public Overridable Property pr10incext() As Decimal
    Get
        Return _pr10incext
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _pr10incext = value Then mustSet = True
        If mustSet Then
            _pr10incext = Value
            PropertyHasChanged("pr10incext")
        End If
    End Set
End Property
Private _pr10incext As Decimal

    <DataMember()>
    Public Overridable Property pr10markuponcost() As Decimal
    Get
        Return _pr10markuponcost
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _pr10markuponcost = value Then mustSet = True
        If mustSet Then
            _pr10markuponcost = Value
            PropertyHasChanged("pr10markuponcost")
        End If
    End Set
End Property
Private _pr10markuponcost As Decimal

    ''' <summary>
    ''' This is the price Amount multiplies by. Changing costprice from 4.50 to 5.00 with QtyDiff -2
    ''' moves Amount from -9.00 to -10.00 on the next read.
    ''' </summary>
    <DataMember()>
    Public Overridable Property costprice() As Decimal
    Get
        Return _costprice
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _costprice = value Then mustSet = True
        If mustSet Then
            _costprice = Value
            PropertyHasChanged("costprice")
        End If
    End Set
End Property
Private _costprice As Decimal

    <DataMember()>
    Public Overridable Property bin() As String
    Get
        Return _bin
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _bin IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_bin) Then mustSet = True
        End If
        If mustSet Then
            _bin = Value
            PropertyHasChanged("bin")
        End If
    End Set
End Property
Private _bin As String

    <DataMember()>
    Public Overridable Property stgroupdescr() As String
    Get
        Return _stgroupdescr
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _stgroupdescr IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_stgroupdescr) Then mustSet = True
        End If
        If mustSet Then
            _stgroupdescr = Value
            PropertyHasChanged("stgroupdescr")
        End If
    End Set
End Property
Private _stgroupdescr As String

    <DataMember()>
    Public Overridable Property isactive() As Boolean
    Get
        Return _isactive
    End Get
    Set(value As Boolean)
        Dim mustSet As Boolean = False
        ' Boolean = compares True and False directly, so the value is stored and a notice raised
        ' only when the value flips.
        If Not _isactive = value Then mustSet = True
        If mustSet Then
            _isactive = Value
            PropertyHasChanged("isactive")
        End If
    End Set
End Property
Private _isactive As Boolean

    <DataMember()>
    Public Overridable Property pr10exc() As Decimal
    Get
        Return _pr10exc
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _pr10exc = value Then mustSet = True
        If mustSet Then
            _pr10exc = Value
            PropertyHasChanged("pr10exc")
        End If
    End Set
End Property
Private _pr10exc As Decimal

    <DataMember()>
    Public Overridable Property pr10excext() As Decimal
    Get
        Return _pr10excext
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _pr10excext = value Then mustSet = True
        If mustSet Then
            _pr10excext = Value
            PropertyHasChanged("pr10excext")
        End If
    End Set
End Property
Private _pr10excext As Decimal

    ''' <summary>
    ''' Like stgroupdescr, unit_name and lot_reference, brandname is not among the columns the
    ''' select lists by name. It is filled only when STOCK_TAKE_DETAIL.* returns a column with this
    ''' name, and otherwise it keeps what it held before the load.
    ''' </summary>
    <DataMember()>
    Public Overridable Property brandname() As String
    Get
        Return _brandname
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _brandname IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_brandname) Then mustSet = True
        End If
        If mustSet Then
            _brandname = Value
            PropertyHasChanged("brandname")
        End If
    End Set
End Property
Private _brandname As String

    <DataMember()>
    Public Overridable Property unit_name() As String
    Get
        Return _unit_name
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _unit_name IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_unit_name) Then mustSet = True
        End If
        If mustSet Then
            _unit_name = Value
            PropertyHasChanged("unit_name")
        End If
    End Set
End Property
Private _unit_name As String

    <DataMember()>
    Public Overridable Property lot_reference() As String
    Get
        Return _lot_reference
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _lot_reference IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_lot_reference) Then mustSet = True
        End If
        If mustSet Then
            _lot_reference = Value
            PropertyHasChanged("lot_reference")
        End If
    End Set
End Property
Private _lot_reference As String

    <DataMember()>
    Public Overridable Property reserved() As Decimal
    Get
        Return _reserved
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _reserved = value Then mustSet = True
        If mustSet Then
            _reserved = Value
            PropertyHasChanged("reserved")
        End If
    End Set
End Property
Private _reserved As Decimal

    <DataMember()>
    Public Overridable Property confirmed_demand() As Decimal
    Get
        Return _confirmed_demand
    End Get
    Set(value As Decimal)
        Dim mustSet As Boolean = False
        If Not _confirmed_demand = value Then mustSet = True
        If mustSet Then
            _confirmed_demand = Value
            PropertyHasChanged("confirmed_demand")
        End If
    End Set
End Property
Private _confirmed_demand As Decimal

    <DataMember()>
    Public Overridable Property date_generated() As DateTime?
    Get
        Return _date_generated
    End Get
    Set(value As DateTime?)
        ' Nullable DateTime equality compares ticks only. A value with the same ticks but a
        ' different Kind is not stored and raises no event.
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _date_generated.HasValue Then mustSet = True
        Else
            If Not value.Equals(_date_generated) Then mustSet = True
        End If
        If mustSet Then
            _date_generated = Value
            PropertyHasChanged("date_generated")
        End If
    End Set
End Property
Private _date_generated As DateTime?

    ''' <summary>
    ''' Empty both when the take has no posting date and when no STOCK_TAKE row matched. This class
    ''' cannot tell the two cases apart.
    ''' </summary>
    <DataMember()>
    Public Overridable Property date_posted() As DateTime?
    Get
        Return _date_posted
    End Get
    Set(value As DateTime?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _date_posted.HasValue Then mustSet = True
        Else
            If Not value.Equals(_date_posted) Then mustSet = True
        End If
        If mustSet Then
            _date_posted = Value
            PropertyHasChanged("date_posted")
        End If
    End Set
End Property
Private _date_posted As DateTime?

    ''' <summary>
    ''' Filled through the alias in the select. A NULL take description and a missing take both load
    ''' as Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property take_description() As String
    Get
        Return _take_description
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _take_description IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_take_description) Then mustSet = True
        End If
        If mustSet Then
            _take_description = Value
            PropertyHasChanged("take_description")
        End If
    End Set
End Property
Private _take_description As String

    <DataMember()>
    Public Overridable Property is_processed() As Boolean
    Get
        Return _is_processed
    End Get
    Set(value As Boolean)
        Dim mustSet As Boolean = False
        If Not _is_processed = value Then mustSet = True
        If mustSet Then
            _is_processed = Value
            PropertyHasChanged("is_processed")
        End If
    End Set
End Property
Private _is_processed As Boolean

    ''' <summary>
    ''' The select lists STOCK_TAKE.warehouseno, which is the same column STOCK_WAREHOUSE is joined
    ''' on. So warehouse_name is the name for this number, or Nothing when no warehouse matches.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouseno() As Integer?
    Get
        Return _warehouseno
    End Get
    Set(value As Integer?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _warehouseno.HasValue Then mustSet = True
        Else
            If Not value.Equals(_warehouseno) Then mustSet = True
        End If
        If mustSet Then
            _warehouseno = Value
            PropertyHasChanged("warehouseno")
        End If
    End Set
End Property
Private _warehouseno As Integer?

    ''' <summary>
    ''' Taken from the joined STOCK_TAKE row, not from the detail row, so it is Nothing whenever the
    ''' take lookup finds no match.
    ''' </summary>
    <DataMember()>
    Public Overridable Property auditno() As Integer?
    Get
        Return _auditno
    End Get
    Set(value As Integer?)
        Dim mustSet As Boolean = False
        If Not value.HasValue Then
            If _auditno.HasValue Then mustSet = True
        Else
            If Not value.Equals(_auditno) Then mustSet = True
        End If
        If mustSet Then
            _auditno = Value
            PropertyHasChanged("auditno")
        End If
    End Set
End Property
Private _auditno As Integer?

    ''' <summary>
    ''' Looked up by joining STOCK_TAKE.CREATEDBY to EMPLOYEES.EMPNO. It is Nothing when the take
    ''' has no creator number or the number matches no employee.
    ''' </summary>
    <DataMember()>
    Public Overridable Property created_empcode() As String
    Get
        Return _created_empcode
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _created_empcode IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_created_empcode) Then mustSet = True
        End If
        If mustSet Then
            _created_empcode = Value
            PropertyHasChanged("created_empcode")
        End If
    End Set
End Property
Private _created_empcode As String

    ''' <summary>
    ''' Joined through STOCK_TAKE.POSTEDBY with a second alias of the employees table, so the
    ''' creator and the poster are looked up independently. A take with a NULL POSTEDBY loads
    ''' Nothing here.
    ''' </summary>
    <DataMember()>
    Public Overridable Property posted_empcode() As String
    Get
        Return _posted_empcode
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _posted_empcode IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_posted_empcode) Then mustSet = True
        End If
        If mustSet Then
            _posted_empcode = Value
            PropertyHasChanged("posted_empcode")
        End If
    End Set
End Property
Private _posted_empcode As String

    <DataMember()>
    Public Overridable Property warehouse_name() As String
    Get
        Return _warehouse_name
    End Get
    Set(value As String)
        Dim mustSet As Boolean = False
        If value Is Nothing Then
            If _warehouse_name IsNot Nothing Then mustSet = True
        Else
            If Not value.Equals(_warehouse_name) Then mustSet = True
        End If
        If mustSet Then
            _warehouse_name = Value
            PropertyHasChanged("warehouse_name")
        End If
    End Set
End Property
Private _warehouse_name As String


    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 34 matches the number of entries. This list, _ToDictionary,
        ' _FromDictionary and _FromSQLReader must name the same 34 columns with the same types, or
        ' a field stops round-tripping.
        Dim ret As New Dictionary(Of String, Type)(34)
        ' Integer? marks columns that keep an empty state through loading. The Decimal and Boolean
        ' entries are columns whose NULL the loaders turn into 0 or False.
        ret("takedetailno") = GetType(Integer?)
        ret("counted") = GetType(Decimal)
        ret("onhand") = GetType(Decimal)
        ret("stockno") = GetType(Integer?)
        ret("takeno") = GetType(Integer?)
        ret("unitno") = GetType(Integer?)
        ret("lotno") = GetType(Integer?)
        ret("stockcode") = GetType(String)
        ret("description") = GetType(String)
        ret("barcode") = GetType(String)
        ret("costextend") = GetType(Decimal)
        ret("pr10inc") = GetType(Decimal)
        ret("pr10incext") = GetType(Decimal)
        ret("pr10markuponcost") = GetType(Decimal)
        ret("costprice") = GetType(Decimal)
        ret("bin") = GetType(String)
        ret("stgroupdescr") = GetType(String)
        ret("isactive") = GetType(Boolean)
        ret("pr10exc") = GetType(Decimal)
        ret("pr10excext") = GetType(Decimal)
        ret("brandname") = GetType(String)
        ret("unit_name") = GetType(String)
        ret("lot_reference") = GetType(String)
        ret("reserved") = GetType(Decimal)
        ret("confirmed_demand") = GetType(Decimal)
        ' Both dates are listed as DateTime?, matching their fields, so a missing date is reported
        ' as no value rather than as a default date.
        ret("date_generated") = GetType(DateTime?)
        ret("date_posted") = GetType(DateTime?)
        ret("take_description") = GetType(String)
        ret("is_processed") = GetType(Boolean)
        ret("warehouseno") = GetType(Integer?)
        ret("auditno") = GetType(Integer?)
        ret("created_empcode") = GetType(String)
        ret("posted_empcode") = GetType(String)
        ret("warehouse_name") = GetType(String)
        ' A fresh dictionary is built on every call, so a caller may change the returned one
        ' without affecting later calls.
        Return ret
    End Function

    ''' <summary>
    ''' Key lookup uses dict's own comparer. With the default case-sensitive comparer, a key spelled
    ''' TAKEDETAILNO does not match, and that field is skipped.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' tempval is reused for every key. Each successful TryGetValue overwrites it, so no value
        ' carries over from one field to the next.
        Dim tempval As Object = Nothing
        ' Writes the backing fields directly, so no PropertyHasChanged is raised while loading. A
        ' key missing from dict leaves its field as it was, so a partial dictionary updates only
        ' the fields it names.
        If dict.TryGetValue("takedetailno", tempval) Then
            ' Is DBNull.Value is a reference test against the single DBNull instance. A plain
            ' Nothing goes to the Else branch instead, where it converts to an empty Integer?, 0
            ' or False depending on the field.
            If tempval Is DBNull.Value Then
                ' Nothing on an Integer? leaves it with no value, which is different from 0.
                _takedetailno = Nothing
            Else
                ' Assigning the Object converts it at run time, which needs Option Strict Off. A
                ' value that won't convert throws InvalidCastException and stops the load partway,
                ' with the earlier fields already replaced.
                _takedetailno = tempval
            End If
        End If
        If dict.TryGetValue("counted", tempval) Then
            If tempval Is DBNull.Value Then
                ' A Decimal can't hold Nothing, so a NULL count becomes 0. QtyDiff then reports
                ' the whole stock on hand as a shortfall: onhand 10 with a NULL count gives -10.
                _counted = Nothing
            Else
                ' The late-bound conversion accepts any boxed number, so an Integer 8 or a Double
                ' 8.5 both land as Decimal. A String is parsed with the current culture.
                _counted = tempval
            End If
        End If
        If dict.TryGetValue("onhand", tempval) Then
            If tempval Is DBNull.Value Then
                _onhand = Nothing
            Else
                _onhand = tempval
            End If
        End If
        If dict.TryGetValue("stockno", tempval) Then
            If tempval Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = tempval
            End If
        End If
        If dict.TryGetValue("takeno", tempval) Then
            If tempval Is DBNull.Value Then
                _takeno = Nothing
            Else
                _takeno = tempval
            End If
        End If
        If dict.TryGetValue("unitno", tempval) Then
            If tempval Is DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = tempval
            End If
        End If
        If dict.TryGetValue("lotno", tempval) Then
            If tempval Is DBNull.Value Then
                _lotno = Nothing
            Else
                _lotno = tempval
            End If
        End If
        If dict.TryGetValue("stockcode", tempval) Then
            If tempval Is DBNull.Value Then
                _stockcode = Nothing
            Else
                ' A non-String value is converted to its text form, so a boxed Integer 42 is
                ' stored as "42".
                _stockcode = tempval
            End If
        End If
        If dict.TryGetValue("description", tempval) Then
            If tempval Is DBNull.Value Then
                _description = Nothing
            Else
                _description = tempval
            End If
        End If
        If dict.TryGetValue("barcode", tempval) Then
            If tempval Is DBNull.Value Then
                _barcode = Nothing
            Else
                _barcode = tempval
            End If
        End If
        If dict.TryGetValue("costextend", tempval) Then
            If tempval Is DBNull.Value Then
                _costextend = Nothing
            Else
                _costextend = tempval
            End If
        End If
        If dict.TryGetValue("pr10inc", tempval) Then
            If tempval Is DBNull.Value Then
                _pr10inc = Nothing
            Else
                _pr10inc = tempval
            End If
        End If
        If dict.TryGetValue("pr10incext", tempval) Then
            If tempval Is DBNull.Value Then
                _pr10incext = Nothing
            Else
                _pr10incext = tempval
            End If
        End If
        If dict.TryGetValue("pr10markuponcost", tempval) Then
            If tempval Is DBNull.Value Then
                _pr10markuponcost = Nothing
            Else
                _pr10markuponcost = tempval
            End If
        End If
        If dict.TryGetValue("costprice", tempval) Then
            If tempval Is DBNull.Value Then
                _costprice = Nothing
            Else
                _costprice = tempval
            End If
        End If
        If dict.TryGetValue("bin", tempval) Then
            If tempval Is DBNull.Value Then
                _bin = Nothing
            Else
                _bin = tempval
            End If
        End If
        If dict.TryGetValue("stgroupdescr", tempval) Then
            If tempval Is DBNull.Value Then
                _stgroupdescr = Nothing
            Else
                _stgroupdescr = tempval
            End If
        End If
        If dict.TryGetValue("isactive", tempval) Then
            If tempval Is DBNull.Value Then
                ' Nothing on a Boolean is False, so a NULL flag reads as inactive.
                _isactive = Nothing
            Else
                ' A boxed number converts to True when nonzero and to False when zero. A String
                ' must read as a Boolean or a number, or the conversion throws.
                _isactive = tempval
            End If
        End If
        If dict.TryGetValue("pr10exc", tempval) Then
            If tempval Is DBNull.Value Then
                _pr10exc = Nothing
            Else
                _pr10exc = tempval
            End If
        End If
        If dict.TryGetValue("pr10excext", tempval) Then
            If tempval Is DBNull.Value Then
                _pr10excext = Nothing
            Else
                _pr10excext = tempval
            End If
        End If
        If dict.TryGetValue("brandname", tempval) Then
            If tempval Is DBNull.Value Then
                _brandname = Nothing
            Else
                _brandname = tempval
            End If
        End If
        If dict.TryGetValue("unit_name", tempval) Then
            If tempval Is DBNull.Value Then
                _unit_name = Nothing
            Else
                _unit_name = tempval
            End If
        End If
        If dict.TryGetValue("lot_reference", tempval) Then
            If tempval Is DBNull.Value Then
                _lot_reference = Nothing
            Else
                _lot_reference = tempval
            End If
        End If
        If dict.TryGetValue("reserved", tempval) Then
            If tempval Is DBNull.Value Then
                _reserved = Nothing
            Else
                _reserved = tempval
            End If
        End If
        If dict.TryGetValue("confirmed_demand", tempval) Then
            If tempval Is DBNull.Value Then
                _confirmed_demand = Nothing
            Else
                _confirmed_demand = tempval
            End If
        End If
        If dict.TryGetValue("date_generated", tempval) Then
            If tempval Is DBNull.Value Then
                _date_generated = Nothing
            Else
                ' A boxed DateTime is stored unchanged, including its Kind. A String goes through
                ' the late-bound conversion and throws if it does not read as a date.
                _date_generated = tempval
            End If
        End If
        If dict.TryGetValue("date_posted", tempval) Then
            If tempval Is DBNull.Value Then
                _date_posted = Nothing
            Else
                _date_posted = tempval
            End If
        End If
        If dict.TryGetValue("take_description", tempval) Then
            If tempval Is DBNull.Value Then
                _take_description = Nothing
            Else
                _take_description = tempval
            End If
        End If
        If dict.TryGetValue("is_processed", tempval) Then
            If tempval Is DBNull.Value Then
                ' This is also False when the detail row has no matching take, because the left
                ' join gives NULL.
                _is_processed = Nothing
            Else
                _is_processed = tempval
            End If
        End If
        If dict.TryGetValue("warehouseno", tempval) Then
            If tempval Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = tempval
            End If
        End If
        If dict.TryGetValue("auditno", tempval) Then
            If tempval Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = tempval
            End If
        End If
        If dict.TryGetValue("created_empcode", tempval) Then
            If tempval Is DBNull.Value Then
                _created_empcode = Nothing
            Else
                _created_empcode = tempval
            End If
        End If
        If dict.TryGetValue("posted_empcode", tempval) Then
            If tempval Is DBNull.Value Then
                _posted_empcode = Nothing
            Else
                _posted_empcode = tempval
            End If
        End If
        If dict.TryGetValue("warehouse_name", tempval) Then
            If tempval Is DBNull.Value Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = tempval
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the backing fields, not the properties. QtyDiff and Amount are left out, so a consumer
    ''' must recompute them from counted, onhand and costprice.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The values are boxed copies or string references in a new dictionary, so edits to the
        ' returned dictionary do not reach this object.
        Dim ret As New Dictionary(Of String, Object)(34)
        ' Boxing an empty Integer? stores Nothing, not DBNull.Value. _FromDictionary reads that
        ' back as no value.
        ret("takedetailno") = _takedetailno
        ' Decimal and Boolean fields always hold a value here. A column that was NULL on load
        ' therefore goes out as 0 or False and can't be told apart from a real zero.
        ret("counted") = _counted
        ret("onhand") = _onhand
        ret("stockno") = _stockno
        ret("takeno") = _takeno
        ret("unitno") = _unitno
        ret("lotno") = _lotno
        ' Strings go out as they are, including Nothing, and are never turned into DBNull.Value
        ' here. Passed back to _FromDictionary, a Nothing takes the Else branch and is stored as
        ' Nothing again.
        ret("stockcode") = _stockcode
        ret("description") = _description
        ret("barcode") = _barcode
        ret("costextend") = _costextend
        ret("pr10inc") = _pr10inc
        ret("pr10incext") = _pr10incext
        ret("pr10markuponcost") = _pr10markuponcost
        ret("costprice") = _costprice
        ret("bin") = _bin
        ret("stgroupdescr") = _stgroupdescr
        ret("isactive") = _isactive
        ret("pr10exc") = _pr10exc
        ret("pr10excext") = _pr10excext
        ret("brandname") = _brandname
        ret("unit_name") = _unit_name
        ret("lot_reference") = _lot_reference
        ret("reserved") = _reserved
        ret("confirmed_demand") = _confirmed_demand
        ret("date_generated") = _date_generated
        ret("date_posted") = _date_posted
        ret("take_description") = _take_description
        ret("is_processed") = _is_processed
        ret("warehouseno") = _warehouseno
        ret("auditno") = _auditno
        ret("created_empcode") = _created_empcode
        ret("posted_empcode") = _posted_empcode
        ret("warehouse_name") = _warehouse_name
        Return ret
    End Function

    ''' <summary>
    ''' Keeping the column ordinals in colidx lets one name-to-index map serve every row of a result
    ''' set, so each field costs one dictionary lookup per row.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' Each successful TryGetValue overwrites i, and i is used only inside that branch, so its
        ' starting 0 is never read as an ordinal.
        Dim i As Integer = 0
        ' colidx maps a column name to its ordinal in reader. A name that isn't in the result set
        ' is skipped and the field keeps its current value, so only the columns the query returns
        ' are refreshed.
        If colidx.TryGetValue("takedetailno", i) Then
            ' IsDBNull has to come before the typed getter, because the typed getters can't return
            ' NULL.
            If reader.IsDBNull(i) Then
                ' Nothing leaves the Integer? with no value, just as _FromDictionary does for
                ' DBNull, so both loaders leave the same state for a NULL key column.
                _takedetailno = Nothing
            Else
                ' GetInt32 expects the column to come back as a 32-bit integer. A provider that
                ' returns the value as another numeric type may throw here.
                _takedetailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("counted", i) Then
            If reader.IsDBNull(i) Then
                ' As in _FromDictionary, a NULL Decimal lands as 0 and a NULL Boolean as False.
                _counted = Nothing
            Else
                ' Unlike _FromDictionary, nothing here converts at run time. The typed getter
                ' needs the provider to hand back a decimal, and a float or text column can throw
                ' InvalidCastException.
                _counted = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("onhand", i) Then
            If reader.IsDBNull(i) Then
                _onhand = Nothing
            Else
                _onhand = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("takeno", i) Then
            If reader.IsDBNull(i) Then
                _takeno = Nothing
            Else
                _takeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("unitno", i) Then
            If reader.IsDBNull(i) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("lotno", i) Then
            If reader.IsDBNull(i) Then
                _lotno = Nothing
            Else
                _lotno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("stockcode", i) Then
            If reader.IsDBNull(i) Then
                _stockcode = Nothing
            Else
                ' GetString needs a text column. A numeric column is not turned into text here and
                ' may throw, unlike the Object conversion in _FromDictionary.
                _stockcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("barcode", i) Then
            If reader.IsDBNull(i) Then
                _barcode = Nothing
            Else
                _barcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("costextend", i) Then
            If reader.IsDBNull(i) Then
                _costextend = Nothing
            Else
                _costextend = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("pr10inc", i) Then
            If reader.IsDBNull(i) Then
                _pr10inc = Nothing
            Else
                _pr10inc = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("pr10incext", i) Then
            If reader.IsDBNull(i) Then
                _pr10incext = Nothing
            Else
                _pr10incext = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("pr10markuponcost", i) Then
            If reader.IsDBNull(i) Then
                _pr10markuponcost = Nothing
            Else
                _pr10markuponcost = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("costprice", i) Then
            If reader.IsDBNull(i) Then
                _costprice = Nothing
            Else
                _costprice = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("bin", i) Then
            If reader.IsDBNull(i) Then
                _bin = Nothing
            Else
                _bin = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("stgroupdescr", i) Then
            If reader.IsDBNull(i) Then
                _stgroupdescr = Nothing
            Else
                _stgroupdescr = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("isactive", i) Then
            If reader.IsDBNull(i) Then
                _isactive = Nothing
            Else
                ' GetBoolean needs a Boolean from the provider. A column stored as 0 and 1
                ' integers may throw instead of reading as False and True.
                _isactive = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pr10exc", i) Then
            If reader.IsDBNull(i) Then
                _pr10exc = Nothing
            Else
                _pr10exc = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("pr10excext", i) Then
            If reader.IsDBNull(i) Then
                _pr10excext = Nothing
            Else
                _pr10excext = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("brandname", i) Then
            If reader.IsDBNull(i) Then
                _brandname = Nothing
            Else
                _brandname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("unit_name", i) Then
            If reader.IsDBNull(i) Then
                _unit_name = Nothing
            Else
                _unit_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("lot_reference", i) Then
            If reader.IsDBNull(i) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("reserved", i) Then
            If reader.IsDBNull(i) Then
                _reserved = Nothing
            Else
                _reserved = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("confirmed_demand", i) Then
            If reader.IsDBNull(i) Then
                _confirmed_demand = Nothing
            Else
                _confirmed_demand = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("date_generated", i) Then
            If reader.IsDBNull(i) Then
                _date_generated = Nothing
            Else
                ' The provider decides the Kind of the returned value, and this code stores it
                ' unchanged.
                _date_generated = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("date_posted", i) Then
            If reader.IsDBNull(i) Then
                _date_posted = Nothing
            Else
                _date_posted = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("take_description", i) Then
            If reader.IsDBNull(i) Then
                _take_description = Nothing
            Else
                _take_description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("is_processed", i) Then
            If reader.IsDBNull(i) Then
                _is_processed = Nothing
            Else
                _is_processed = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("warehouseno", i) Then
            If reader.IsDBNull(i) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("auditno", i) Then
            If reader.IsDBNull(i) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("created_empcode", i) Then
            If reader.IsDBNull(i) Then
                _created_empcode = Nothing
            Else
                _created_empcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("posted_empcode", i) Then
            If reader.IsDBNull(i) Then
                _posted_empcode = Nothing
            Else
                _posted_empcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("warehouse_name", i) Then
            If reader.IsDBNull(i) Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = reader.GetString(i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The aliases in this text are what let the loaders find the take description, the employee
    ''' codes and the warehouse name. Renaming one here without renaming its key in the loaders
    ''' leaves that field unfilled.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Every join is a left join, so each STOCK_TAKE_DETAIL row is kept even when its take,
            ' employees or warehouse have no match. The take columns then come back NULL, and the
            ' reader turns them into Nothing for the dates, codes and names and into False for
            ' is_processed.
            Dim sql As XElement = <sql><![CDATA[select
STOCK_TAKE_DETAIL.*,
STOCK_TAKE.DATE_GENERATED,
STOCK_TAKE.DATE_POSTED,
STOCK_TAKE.DESCRIPTION as take_description,
STOCK_TAKE.IS_PROCESSED,
STOCK_TAKE.warehouseno,
STOCK_TAKE.auditno,
emp_created.empcode as created_empcode,
emp_posted.empcode as posted_empcode,
STOCK_WAREHOUSE.name as warehouse_name
from
STOCK_TAKE_DETAIL
left join STOCK_TAKE on (STOCK_TAKE_DETAIL.TAKENO = STOCK_TAKE.TAKENO)
left join EMPLOYEES emp_created on (STOCK_TAKE.CREATEDBY = emp_created.EMPNO)
left join employees emp_posted on (STOCK_TAKE.POSTEDBY = emp_posted.EMPNO)
left join STOCK_WAREHOUSE on (STOCK_TAKE.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)]]></sql>
            ' Value returns the CDATA text unescaped, so the SQL can use characters such as < and
            ' & as written.
            Return sql.Value
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Wraps the exact select text as a subquery, so the count equals the number of rows
            ' __SQL_Select_All returns, including any rows multiplied by the joins. An edit to the
            ' select must be copied here as well, or the count and the rows stop agreeing.
            Dim sql As XElement = <sql><![CDATA[SELECT count(*) FROM (select
STOCK_TAKE_DETAIL.*,
STOCK_TAKE.DATE_GENERATED,
STOCK_TAKE.DATE_POSTED,
STOCK_TAKE.DESCRIPTION as take_description,
STOCK_TAKE.IS_PROCESSED,
STOCK_TAKE.warehouseno,
STOCK_TAKE.auditno,
emp_created.empcode as created_empcode,
emp_posted.empcode as posted_empcode,
STOCK_WAREHOUSE.name as warehouse_name
from
STOCK_TAKE_DETAIL
left join STOCK_TAKE on (STOCK_TAKE_DETAIL.TAKENO = STOCK_TAKE.TAKENO)
left join EMPLOYEES emp_created on (STOCK_TAKE.CREATEDBY = emp_created.EMPNO)
left join employees emp_posted on (STOCK_TAKE.POSTEDBY = emp_posted.EMPNO)
left join STOCK_WAREHOUSE on (STOCK_TAKE.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO))]]></sql>
            ' The outer count(*) counts result rows, so detail rows whose joined columns are all
            ' NULL still add one each.
            Return sql.Value
        End Get
    End Property


End Class
End Namespace
