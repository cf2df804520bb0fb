' Holds one row of the active-item label query as a serializable record whose setters report each
' real change through PropertyHasChanged. Data enters either from a dictionary of boxed values or
' from an IDataReader row plus a name-to-ordinal map. It leaves through _ToDictionary, which uses
' the same 35 keys that _FromDictionary reads, so feeding its result back in restores the fields.
' Both loaders bypass the setters, so a freshly loaded record reports no change until a property
' is assigned afterwards. The query text and its count wrapper are exposed as read-only string
' properties, and the imported namespace supplies the DataMember and IgnoreDataMember attributes
' that choose what serializes.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Label record built from the active-item query. Every property raises PropertyHasChanged only
''' when its value really changes. The three loaders write the backing fields directly, so loading
''' raises no change. The record names no table and has no primary key.
''' </summary>
Public Class stock_label
    Inherits DDBaseGeneric(Of stock_label)

    ''' <summary>
    ''' Each DataMember property pairs with a Dim field declared right after it, and the loaders and
    ''' _ToDictionary read and write those fields, never the properties.
    ''' </summary>
    <DataMember>
    Public Overridable Property group As String
        Get
            ' Reading never raises a change; only the setter below calls PropertyHasChanged.
            Return _group
        End Get
        Set(value As String)
            ' Null is tested first because value.Equals would throw NullReferenceException on
            ' Nothing. Assigning Nothing raises a change only when a value was held, so assigning
            ' Nothing twice raises nothing.
            If value Is Nothing Then
                If _group IsNot Nothing Then
                    _group = value
                    ' The field is written before PropertyHasChanged runs, so anything the
                    ' notification reads through the getter already sees the new value.
                    PropertyHasChanged("group")
                End If
            Else
                ' String.Equals is ordinal and case-sensitive, so a value that differs only in
                ' case or trailing spaces counts as a change. When _group is Nothing, Equals
                ' returns False, so the first non-null assignment always raises a change.
                If Not value.Equals(_group) Then
                    _group = value
                    ' The compiler does not tie this literal to the property, so renaming the
                    ' property means editing this string by hand, along with the same name in
                    ' _Fields, both loaders and _ToDictionary.
                    PropertyHasChanged("group")
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, so a new record reports Nothing for group until a setter or loader writes
    ''' it.
    ''' </summary>
    Dim _group As String

    <DataMember>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    _stcode = value
                    PropertyHasChanged("stcode")
                End If
            Else
                ' For instance, assigning "AB1" while _stcode holds "ab1" raises a change, and
                ' assigning "AB1" a second time then raises none.
                If Not value.Equals(_stcode) Then
                    _stcode = value
                    PropertyHasChanged("stcode")
                End If
            End If
        End Set
    End Property
    Dim _stcode As String

    ''' <summary>
    ''' instock is a plain Decimal, so a NULL stock level reads as 0, the same as an item that holds
    ''' no stock.
    ''' </summary>
    <DataMember>
    Public Overridable Property instock As Decimal
        Get
            Return _instock
        End Get
        Set(value As Decimal)
            ' Decimal equality compares the numeric value and ignores scale. Assigning 1.00 over
            ' 1.0 raises no change, and the field keeps its old scale because it is not
            ' reassigned.
            If Not _instock = value Then
                ' A price or stock level loaded from NULL is already 0, so assigning 0 afterwards
                ' raises no change.
                _instock = value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property
    Dim _instock As Decimal

    <DataMember>
    Public Overridable Property stockno As Integer?
        Get
            Return _stockno
        End Get
        Set(value As Integer?)
            ' An empty value is checked through HasValue, so assigning Nothing over Nothing raises
            ' no change. Assigning the same number again also raises none, because Nullable.Equals
            ' compares the held values.
            If Not value.HasValue Then
                If _stockno.HasValue Then
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            Else
                ' When _stockno is empty, it boxes to Nothing as the Equals argument and Equals
                ' returns False, so the number is stored. Worked through: empty to 5 raises a
                ' change, 5 to 5 raises none, 5 to 6 raises one.
                If Not value.Equals(_stockno) Then
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts empty, unlike the Decimal fields, which start at 0.
    ''' </summary>
    Dim _stockno As Integer?

    <DataMember>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    _description1 = value
                    PropertyHasChanged("description1")
                End If
            Else
                ' description1 and short_description are independent fields, and assigning one
                ' leaves the other unchanged.
                If Not value.Equals(_description1) Then
                    _description1 = value
                    PropertyHasChanged("description1")
                End If
            End If
        End Set
    End Property
    Dim _description1 As String

    <DataMember>
    Public Overridable Property bin As Integer?
        Get
            Return _bin
        End Get
        Set(value As Integer?)
            If Not value.HasValue Then
                If _bin.HasValue Then
                    _bin = value
                    PropertyHasChanged("bin")
                End If
            Else
                ' The query matches bin to STBINLOCATIONS.GROUPNO to fill bindescr. Changing bin
                ' here does not refresh bindescr, which keeps the text loaded with the row.
                If Not value.Equals(_bin) Then
                    _bin = value
                    PropertyHasChanged("bin")
                End If
            End If
        End Set
    End Property
    Dim _bin As Integer?

    <DataMember>
    Public Overridable Property bindescr As String
        Get
            Return _bindescr
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _bindescr IsNot Nothing Then
                    _bindescr = value
                    PropertyHasChanged("bindescr")
                End If
            Else
                If Not value.Equals(_bindescr) Then
                    _bindescr = value
                    PropertyHasChanged("bindescr")
                End If
            End If
        End Set
    End Property
    Dim _bindescr As String

    <DataMember>
    Public Overridable Property crcode As String
        Get
            Return _crcode
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _crcode IsNot Nothing Then
                    _crcode = value
                    PropertyHasChanged("crcode")
                End If
            Else
                ' The query takes crcode from the CRMASTER row whose CREDITORNO equals the item's
                ' SUPPLIERNO. No supplier number is kept in this record, so this text is its only
                ' supplier link.
                If Not value.Equals(_crcode) Then
                    _crcode = value
                    PropertyHasChanged("crcode")
                End If
            End If
        End Set
    End Property
    Dim _crcode As String

    ''' <summary>
    ''' labels_to_print is nullable, so an item with no count set stays empty rather than 0.
    ''' </summary>
    <DataMember>
    Public Overridable Property labels_to_print As Integer?
        Get
            Return _labels_to_print
        End Get
        Set(value As Integer?)
            If Not value.HasValue Then
                If _labels_to_print.HasValue Then
                    _labels_to_print = value
                    PropertyHasChanged("labels_to_print")
                End If
            Else
                ' An empty value and 0 are not equal, so assigning 0 over an empty labels_to_print
                ' raises a change and leaves 0 stored.
                If Not value.Equals(_labels_to_print) Then
                    _labels_to_print = value
                    PropertyHasChanged("labels_to_print")
                End If
            End If
        End Set
    End Property
    Dim _labels_to_print As Integer?

    <DataMember>
    Public Overridable Property pr1_inc As Decimal
        Get
            Return _pr1_inc
        End Get
        Set(value As Decimal)
            ' Not binds more loosely than =, so this reads as Not (_pr1_inc = value). Assigning
            ' 12.50 over 12.50 raises nothing, while 12.50 over 12.49 raises one change.
            If Not _pr1_inc = value Then
                _pr1_inc = value
                PropertyHasChanged("pr1_inc")
            End If
        End Set
    End Property
    Dim _pr1_inc As Decimal

    <DataMember>
    Public Overridable Property pr2_inc As Decimal
        Get
            Return _pr2_inc
        End Get
        Set(value As Decimal)
            If Not _pr2_inc = value Then
                _pr2_inc = value
                PropertyHasChanged("pr2_inc")
            End If
        End Set
    End Property
    Dim _pr2_inc As Decimal

    <DataMember>
    Public Overridable Property pr3_inc As Decimal
        Get
            Return _pr3_inc
        End Get
        Set(value As Decimal)
            If Not _pr3_inc = value Then
                _pr3_inc = value
                PropertyHasChanged("pr3_inc")
            End If
        End Set
    End Property
    Dim _pr3_inc As Decimal

    <DataMember>
    Public Overridable Property pr4_inc As Decimal
        Get
            Return _pr4_inc
        End Get
        Set(value As Decimal)
            If Not _pr4_inc = value Then
                _pr4_inc = value
                PropertyHasChanged("pr4_inc")
            End If
        End Set
    End Property
    Dim _pr4_inc As Decimal

    <DataMember>
    Public Overridable Property pr5_inc As Decimal
        Get
            Return _pr5_inc
        End Get
        Set(value As Decimal)
            If Not _pr5_inc = value Then
                _pr5_inc = value
                PropertyHasChanged("pr5_inc")
            End If
        End Set
    End Property
    Dim _pr5_inc As Decimal

    <DataMember>
    Public Overridable Property pr6_inc As Decimal
        Get
            Return _pr6_inc
        End Get
        Set(value As Decimal)
            If Not _pr6_inc = value Then
                _pr6_inc = value
                PropertyHasChanged("pr6_inc")
            End If
        End Set
    End Property
    Dim _pr6_inc As Decimal

    <DataMember>
    Public Overridable Property pr7_inc As Decimal
        Get
            Return _pr7_inc
        End Get
        Set(value As Decimal)
            If Not _pr7_inc = value Then
                _pr7_inc = value
                PropertyHasChanged("pr7_inc")
            End If
        End Set
    End Property
    Dim _pr7_inc As Decimal

    <DataMember>
    Public Overridable Property pr8_inc As Decimal
        Get
            Return _pr8_inc
        End Get
        Set(value As Decimal)
            If Not _pr8_inc = value Then
                _pr8_inc = value
                PropertyHasChanged("pr8_inc")
            End If
        End Set
    End Property
    Dim _pr8_inc As Decimal

    <DataMember>
    Public Overridable Property pr9_inc As Decimal
        Get
            Return _pr9_inc
        End Get
        Set(value As Decimal)
            If Not _pr9_inc = value Then
                _pr9_inc = value
                PropertyHasChanged("pr9_inc")
            End If
        End Set
    End Property
    Dim _pr9_inc As Decimal

    <DataMember>
    Public Overridable Property pr10_inc As Decimal
        Get
            Return _pr10_inc
        End Get
        Set(value As Decimal)
            ' The query fills pr10_inc and selling_unit_pr10_inc from the same STOCK_UNIT_PRICE
            ' column, but each has its own field and setter, so changing one leaves the other as
            ' loaded.
            If Not _pr10_inc = value Then
                _pr10_inc = value
                PropertyHasChanged("pr10_inc")
            End If
        End Set
    End Property
    Dim _pr10_inc As Decimal

    <DataMember>
    Public Overridable Property special_inc As Decimal
        Get
            Return _special_inc
        End Get
        Set(value As Decimal)
            ' special_inc is handled exactly like pr1_inc to pr10_inc, with NULL loading as 0 in
            ' both loaders.
            If Not _special_inc = value Then
                _special_inc = value
                PropertyHasChanged("special_inc")
            End If
        End Set
    End Property
    Dim _special_inc As Decimal

    <DataMember>
    Public Overridable Property datebought As Date?
        Get
            Return _datebought
        End Get
        Set(value As Date?)
            If Not value.HasValue Then
                If _datebought.HasValue Then
                    _datebought = value
                    PropertyHasChanged("datebought")
                End If
            Else
                ' DateTime equality compares ticks only and ignores Kind, so a value that differs
                ' from the stored one only in DateTimeKind is treated as unchanged and is not
                ' stored.
                If Not value.Equals(_datebought) Then
                    _datebought = value
                    PropertyHasChanged("datebought")
                End If
            End If
        End Set
    End Property
    Dim _datebought As Date?

    <DataMember>
    Public Overridable Property barcode As String
        Get
            Return _barcode
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _barcode IsNot Nothing Then
                    _barcode = value
                    PropertyHasChanged("barcode")
                End If
            Else
                ' barcode and selling_barcode are separate fields, so assigning one leaves the
                ' other unchanged.
                If Not value.Equals(_barcode) Then
                    _barcode = value
                    PropertyHasChanged("barcode")
                End If
            End If
        End Set
    End Property
    Dim _barcode As String

    ''' <summary>
    ''' label_print_price is a plain Boolean, so a NULL in the database reads as False.
    ''' </summary>
    <DataMember>
    Public Overridable Property label_print_price As Boolean
        Get
            Return _label_print_price
        End Get
        Set(value As Boolean)
            ' With only two possible values, setting True over False raises one change, and
            ' setting True again raises none.
            If Not _label_print_price = value Then
                _label_print_price = value
                PropertyHasChanged("label_print_price")
            End If
        End Set
    End Property
    Dim _label_print_price As Boolean

    <DataMember>
    Public Overridable Property lastgrvno As Integer?
        Get
            Return _lastgrvno
        End Get
        Set(value As Integer?)
            If Not value.HasValue Then
                If _lastgrvno.HasValue Then
                    _lastgrvno = value
                    PropertyHasChanged("lastgrvno")
                End If
            Else
                ' Setting lastgrvno does not change supplier_docno, which the query read from the
                ' receipt carrying this number.
                If Not value.Equals(_lastgrvno) Then
                    _lastgrvno = value
                    PropertyHasChanged("lastgrvno")
                End If
            End If
        End Set
    End Property
    Dim _lastgrvno As Integer?

    <DataMember>
    Public Overridable Property supplier_docno As String
        Get
            Return _supplier_docno
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _supplier_docno IsNot Nothing Then
                    _supplier_docno = value
                    PropertyHasChanged("supplier_docno")
                End If
            Else
                If Not value.Equals(_supplier_docno) Then
                    _supplier_docno = value
                    PropertyHasChanged("supplier_docno")
                End If
            End If
        End Set
    End Property
    Dim _supplier_docno As String

    <DataMember>
    Public Overridable Property purchase_unit_name As String
        Get
            Return _purchase_unit_name
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _purchase_unit_name IsNot Nothing Then
                    _purchase_unit_name = value
                    PropertyHasChanged("purchase_unit_name")
                End If
            Else
                ' purchase_unit_name comes from the STOCK_UNIT_PRICE row reached through
                ' BUYING_UNITNO, and selling_unit_name from the row reached through MAIN_UNITNO.
                ' Both can name the same unit when those two numbers match.
                If Not value.Equals(_purchase_unit_name) Then
                    _purchase_unit_name = value
                    PropertyHasChanged("purchase_unit_name")
                End If
            End If
        End Set
    End Property
    Dim _purchase_unit_name As String

    <DataMember>
    Public Overridable Property purchase_unit_pr10_inc As Decimal
        Get
            Return _purchase_unit_pr10_inc
        End Get
        Set(value As Decimal)
            If Not _purchase_unit_pr10_inc = value Then
                _purchase_unit_pr10_inc = value
                PropertyHasChanged("purchase_unit_pr10_inc")
            End If
        End Set
    End Property
    Dim _purchase_unit_pr10_inc As Decimal

    <DataMember>
    Public Overridable Property purchase_barcode As String
        Get
            Return _purchase_barcode
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _purchase_barcode IsNot Nothing Then
                    _purchase_barcode = value
                    PropertyHasChanged("purchase_barcode")
                End If
            Else
                ' This barcode belongs to the buying unit's barcode list. Assigning it does not
                ' touch barcode or selling_barcode, which come from STMASTER.
                If Not value.Equals(_purchase_barcode) Then
                    _purchase_barcode = value
                    PropertyHasChanged("purchase_barcode")
                End If
            End If
        End Set
    End Property
    Dim _purchase_barcode As String

    <DataMember>
    Public Overridable Property selling_unit_name As String
        Get
            Return _selling_unit_name
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _selling_unit_name IsNot Nothing Then
                    _selling_unit_name = value
                    PropertyHasChanged("selling_unit_name")
                End If
            Else
                If Not value.Equals(_selling_unit_name) Then
                    _selling_unit_name = value
                    PropertyHasChanged("selling_unit_name")
                End If
            End If
        End Set
    End Property
    Dim _selling_unit_name As String

    <DataMember>
    Public Overridable Property selling_unit_pr10_inc As Decimal
        Get
            Return _selling_unit_pr10_inc
        End Get
        Set(value As Decimal)
            If Not _selling_unit_pr10_inc = value Then
                _selling_unit_pr10_inc = value
                PropertyHasChanged("selling_unit_pr10_inc")
            End If
        End Set
    End Property
    Dim _selling_unit_pr10_inc As Decimal

    <DataMember>
    Public Overridable Property selling_barcode As String
        Get
            Return _selling_barcode
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _selling_barcode IsNot Nothing Then
                    _selling_barcode = value
                    PropertyHasChanged("selling_barcode")
                End If
            Else
                If Not value.Equals(_selling_barcode) Then
                    _selling_barcode = value
                    PropertyHasChanged("selling_barcode")
                End If
            End If
        End Set
    End Property
    Dim _selling_barcode As String

    <DataMember>
    Public Overridable Property brand_name As String
        Get
            Return _brand_name
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _brand_name IsNot Nothing Then
                    _brand_name = value
                    PropertyHasChanged("brand_name")
                End If
            Else
                If Not value.Equals(_brand_name) Then
                    _brand_name = value
                    PropertyHasChanged("brand_name")
                End If
            End If
        End Set
    End Property
    Dim _brand_name As String

    <DataMember>
    Public Overridable Property short_description As String
        Get
            Return _short_description
        End Get
        Set(value As String)
            If value Is Nothing Then
                If _short_description IsNot Nothing Then
                    _short_description = value
                    PropertyHasChanged("short_description")
                End If
            Else
                If Not value.Equals(_short_description) Then
                    _short_description = value
                    PropertyHasChanged("short_description")
                End If
            End If
        End Set
    End Property
    Dim _short_description As String

    ''' <summary>
    ''' The query coalesces this column to 0, so it is empty only when it is set in code or loaded
    ''' from a dictionary.
    ''' </summary>
    <DataMember>
    Public Overridable Property bestbefore_days As Integer?
        Get
            Return _bestbefore_days
        End Get
        Set(value As Integer?)
            If Not value.HasValue Then
                If _bestbefore_days.HasValue Then
                    _bestbefore_days = value
                    PropertyHasChanged("bestbefore_days")
                End If
            Else
                ' The query sends 0 for a missing day count, so assigning Nothing over that loaded
                ' 0 raises a change and leaves the field empty.
                If Not value.Equals(_bestbefore_days) Then
                    _bestbefore_days = value
                    PropertyHasChanged("bestbefore_days")
                End If
            End If
        End Set
    End Property
    Dim _bestbefore_days As Integer?

    ''' <summary>
    ''' The query derives this from CURRENT_DATE and bestbefore_days. Setting it here does not
    ''' change bestbefore_days, and changing bestbefore_days does not update it.
    ''' </summary>
    <DataMember>
    Public Overridable Property bestbefore_fromtoday As Date?
        Get
            Return _bestbefore_fromtoday
        End Get
        Set(value As Date?)
            If Not value.HasValue Then
                If _bestbefore_fromtoday.HasValue Then
                    _bestbefore_fromtoday = value
                    PropertyHasChanged("bestbefore_fromtoday")
                End If
            Else
                If Not value.Equals(_bestbefore_fromtoday) Then
                    _bestbefore_fromtoday = value
                    PropertyHasChanged("bestbefore_fromtoday")
                End If
            End If
        End Set
    End Property
    Dim _bestbefore_fromtoday As Date?

    ''' <summary>
    ''' Maps each field name to its CLR type, in declaration order. Value fields that can be empty
    ''' are listed as nullable types. Dictionary.Add throws ArgumentException on a repeated name, so
    ''' each name may appear only once. A new field must be added here, in both loaders, in
    ''' _ToDictionary and in both queries, keeping the count at 35 in step.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 35 equals the number of Add calls below, so the dictionary never resizes
        ' while it is filled.
        Dim retval As New Dictionary(Of String, Type)(35)
        ' The order follows the query's select list, but nothing here depends on it, because the
        ' reader loader finds columns by name through colidx, not by position.
        retval.Add("group", GetType(String))
        retval.Add("stcode", GetType(String))
        retval.Add("instock", GetType(Decimal))
        retval.Add("stockno", GetType(Integer?))
        retval.Add("description1", GetType(String))
        retval.Add("bin", GetType(Integer?))
        retval.Add("bindescr", GetType(String))
        retval.Add("crcode", GetType(String))
        retval.Add("labels_to_print", GetType(Integer?))
        retval.Add("pr1_inc", GetType(Decimal))
        retval.Add("pr2_inc", GetType(Decimal))
        retval.Add("pr3_inc", GetType(Decimal))
        retval.Add("pr4_inc", GetType(Decimal))
        retval.Add("pr5_inc", GetType(Decimal))
        retval.Add("pr6_inc", GetType(Decimal))
        retval.Add("pr7_inc", GetType(Decimal))
        retval.Add("pr8_inc", GetType(Decimal))
        retval.Add("pr9_inc", GetType(Decimal))
        retval.Add("pr10_inc", GetType(Decimal))
        retval.Add("special_inc", GetType(Decimal))
        retval.Add("datebought", GetType(Date?))
        retval.Add("barcode", GetType(String))
        retval.Add("label_print_price", GetType(Boolean))
        retval.Add("lastgrvno", GetType(Integer?))
        retval.Add("supplier_docno", GetType(String))
        retval.Add("purchase_unit_name", GetType(String))
        retval.Add("purchase_unit_pr10_inc", GetType(Decimal))
        retval.Add("purchase_barcode", GetType(String))
        retval.Add("selling_unit_name", GetType(String))
        retval.Add("selling_unit_pr10_inc", GetType(Decimal))
        retval.Add("selling_barcode", GetType(String))
        retval.Add("brand_name", GetType(String))
        retval.Add("short_description", GetType(String))
        retval.Add("bestbefore_days", GetType(Integer?))
        retval.Add("bestbefore_fromtoday", GetType(Date?))
        ' A new dictionary is built on each call, so a caller may change the result without
        ' affecting later calls.
        Return retval
    End Function

    ''' <summary>
    ''' Fields are written directly, so loading never calls PropertyHasChanged. A key absent from
    ''' dict leaves its field as it was, so a partial dictionary updates only the fields it names.
    ''' DBNull becomes Nothing for strings and nullable fields, 0 for decimals and False for
    ''' label_print_price. After loading, a NULL price and a real zero price therefore cannot be
    ''' told apart.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' v is reused for every key. TryGetValue overwrites it on each call, so no value carries
        ' over from an earlier key.
        Dim v As Object = Nothing
        ' dict must not be Nothing, or this first TryGetValue throws. Keys are matched with dict's
        ' own comparer, so under the default comparer a key spelled "Group" does not match, and
        ' the field keeps its old value.
        If dict.TryGetValue("group", v) Then
            If v Is DBNull.Value Then
                _group = Nothing
            Else
                ' CType from Object to String goes through the VB runtime conversion, so a boxed
                ' number arrives as its text rather than failing.
                _group = CType(v, String)
            End If
        End If
        If dict.TryGetValue("stcode", v) Then
            If v Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CType(v, String)
            End If
        End If
        If dict.TryGetValue("instock", v) Then
            If v Is DBNull.Value Then
                ' Decimal fields have no empty state, so DBNull loads as 0, not as a missing
                ' value.
                _instock = 0
            Else
                ' CType from Object to Decimal converts by value, so a boxed Integer or Double is
                ' accepted. A string is parsed, and text that is not a number throws.
                _instock = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("stockno", v) Then
            If v Is DBNull.Value Then
                _stockno = Nothing
            Else
                ' CType of Nothing to Integer? gives an empty value. Nullable fields therefore
                ' load as empty whether dict holds DBNull or Nothing, which is the form
                ' _ToDictionary produces.
                _stockno = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("description1", v) Then
            If v Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CType(v, String)
            End If
        End If
        If dict.TryGetValue("bin", v) Then
            If v Is DBNull.Value Then
                _bin = Nothing
            Else
                _bin = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("bindescr", v) Then
            If v Is DBNull.Value Then
                _bindescr = Nothing
            Else
                _bindescr = CType(v, String)
            End If
        End If
        If dict.TryGetValue("crcode", v) Then
            If v Is DBNull.Value Then
                _crcode = Nothing
            Else
                _crcode = CType(v, String)
            End If
        End If
        If dict.TryGetValue("labels_to_print", v) Then
            If v Is DBNull.Value Then
                _labels_to_print = Nothing
            Else
                _labels_to_print = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("pr1_inc", v) Then
            If v Is DBNull.Value Then
                _pr1_inc = 0
            Else
                _pr1_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr2_inc", v) Then
            If v Is DBNull.Value Then
                _pr2_inc = 0
            Else
                _pr2_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr3_inc", v) Then
            If v Is DBNull.Value Then
                _pr3_inc = 0
            Else
                _pr3_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr4_inc", v) Then
            If v Is DBNull.Value Then
                _pr4_inc = 0
            Else
                _pr4_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr5_inc", v) Then
            If v Is DBNull.Value Then
                _pr5_inc = 0
            Else
                _pr5_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr6_inc", v) Then
            If v Is DBNull.Value Then
                _pr6_inc = 0
            Else
                _pr6_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr7_inc", v) Then
            If v Is DBNull.Value Then
                _pr7_inc = 0
            Else
                _pr7_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr8_inc", v) Then
            If v Is DBNull.Value Then
                _pr8_inc = 0
            Else
                _pr8_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr9_inc", v) Then
            If v Is DBNull.Value Then
                _pr9_inc = 0
            Else
                _pr9_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("pr10_inc", v) Then
            If v Is DBNull.Value Then
                _pr10_inc = 0
            Else
                _pr10_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("special_inc", v) Then
            If v Is DBNull.Value Then
                _special_inc = 0
            Else
                _special_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("datebought", v) Then
            If v Is DBNull.Value Then
                _datebought = Nothing
            Else
                _datebought = CType(v, Date?)
            End If
        End If
        If dict.TryGetValue("barcode", v) Then
            If v Is DBNull.Value Then
                _barcode = Nothing
            Else
                _barcode = CType(v, String)
            End If
        End If
        If dict.TryGetValue("label_print_price", v) Then
            If v Is DBNull.Value Then
                _label_print_price = False
            Else
                ' The VB runtime conversion turns any nonzero boxed number into True and 0 into
                ' False.
                _label_print_price = CType(v, Boolean)
            End If
        End If
        If dict.TryGetValue("lastgrvno", v) Then
            If v Is DBNull.Value Then
                _lastgrvno = Nothing
            Else
                _lastgrvno = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("supplier_docno", v) Then
            If v Is DBNull.Value Then
                _supplier_docno = Nothing
            Else
                _supplier_docno = CType(v, String)
            End If
        End If
        If dict.TryGetValue("purchase_unit_name", v) Then
            If v Is DBNull.Value Then
                _purchase_unit_name = Nothing
            Else
                _purchase_unit_name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("purchase_unit_pr10_inc", v) Then
            If v Is DBNull.Value Then
                _purchase_unit_pr10_inc = 0
            Else
                _purchase_unit_pr10_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("purchase_barcode", v) Then
            If v Is DBNull.Value Then
                _purchase_barcode = Nothing
            Else
                _purchase_barcode = CType(v, String)
            End If
        End If
        If dict.TryGetValue("selling_unit_name", v) Then
            If v Is DBNull.Value Then
                _selling_unit_name = Nothing
            Else
                _selling_unit_name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("selling_unit_pr10_inc", v) Then
            If v Is DBNull.Value Then
                _selling_unit_pr10_inc = 0
            Else
                _selling_unit_pr10_inc = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("selling_barcode", v) Then
            If v Is DBNull.Value Then
                _selling_barcode = Nothing
            Else
                _selling_barcode = CType(v, String)
            End If
        End If
        If dict.TryGetValue("brand_name", v) Then
            If v Is DBNull.Value Then
                _brand_name = Nothing
            Else
                _brand_name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("short_description", v) Then
            If v Is DBNull.Value Then
                _short_description = Nothing
            Else
                _short_description = CType(v, String)
            End If
        End If
        If dict.TryGetValue("bestbefore_days", v) Then
            If v Is DBNull.Value Then
                _bestbefore_days = Nothing
            Else
                _bestbefore_days = CType(v, Integer?)
            End If
        End If
        If dict.TryGetValue("bestbefore_fromtoday", v) Then
            If v Is DBNull.Value Then
                _bestbefore_fromtoday = Nothing
            Else
                _bestbefore_fromtoday = CType(v, Date?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Nullable with no value boxes to Nothing, not DBNull. Empty stockno, bin, dates and similar
    ''' fields therefore go out as Nothing, which _FromDictionary reads back as empty. Decimal and
    ''' Boolean fields always go out as values, so a price loaded from NULL is written back as 0.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity of 35 equals the number of entries added below.
        Dim dict As New Dictionary(Of String, Object)(35)
        ' Each value is captured at the moment of its Add, so later changes to the record do not
        ' alter a dictionary already returned.
        dict.Add("group", _group)
        dict.Add("stcode", _stcode)
        ' A Decimal boxes with its scale, so a value loaded as 1.50 goes out as 1.50, not 1.5.
        dict.Add("instock", _instock)
        dict.Add("stockno", _stockno)
        dict.Add("description1", _description1)
        dict.Add("bin", _bin)
        dict.Add("bindescr", _bindescr)
        dict.Add("crcode", _crcode)
        ' An empty labels_to_print goes out as Nothing and a count of 0 as a boxed 0, so the two
        ' stay distinct through a round trip.
        dict.Add("labels_to_print", _labels_to_print)
        dict.Add("pr1_inc", _pr1_inc)
        dict.Add("pr2_inc", _pr2_inc)
        dict.Add("pr3_inc", _pr3_inc)
        dict.Add("pr4_inc", _pr4_inc)
        dict.Add("pr5_inc", _pr5_inc)
        dict.Add("pr6_inc", _pr6_inc)
        dict.Add("pr7_inc", _pr7_inc)
        dict.Add("pr8_inc", _pr8_inc)
        dict.Add("pr9_inc", _pr9_inc)
        dict.Add("pr10_inc", _pr10_inc)
        dict.Add("special_inc", _special_inc)
        dict.Add("datebought", _datebought)
        dict.Add("barcode", _barcode)
        dict.Add("label_print_price", _label_print_price)
        dict.Add("lastgrvno", _lastgrvno)
        dict.Add("supplier_docno", _supplier_docno)
        dict.Add("purchase_unit_name", _purchase_unit_name)
        dict.Add("purchase_unit_pr10_inc", _purchase_unit_pr10_inc)
        dict.Add("purchase_barcode", _purchase_barcode)
        dict.Add("selling_unit_name", _selling_unit_name)
        dict.Add("selling_unit_pr10_inc", _selling_unit_pr10_inc)
        dict.Add("selling_barcode", _selling_barcode)
        dict.Add("brand_name", _brand_name)
        dict.Add("short_description", _short_description)
        dict.Add("bestbefore_days", _bestbefore_days)
        dict.Add("bestbefore_fromtoday", _bestbefore_fromtoday)
        ' Every key here has a matching branch in _FromDictionary, so passing this result back in
        ' rewrites all 35 fields.
        Return dict
    End Function

    ''' <summary>
    ''' Columns are found by the lowercase field name in colidx. A name missing from colidx leaves
    ''' that field untouched. As in _FromDictionary, fields are set directly, so no change is
    ''' raised.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused for every column. TryGetValue sets it to 0 on a missing key, but it is
        ' read only inside the True branch, so that 0 is never used as an ordinal.
        Dim idx As Integer
        ' The keys here are lowercase, while the query writes its column names in upper or mixed
        ' case, including the quoted alias "Group". colidx must therefore be keyed by lowercase
        ' names, or these fields stay as they were.
        If colidx.TryGetValue("group", idx) Then
            ' IsDBNull is checked before each typed getter because GetString, GetInt32,
            ' GetDecimal, GetDateTime and GetBoolean cannot return a database NULL. A NULL becomes
            ' Nothing, 0 or False, as in _FromDictionary.
            If reader.IsDBNull(idx) Then
                ' A NULL string becomes Nothing, never an empty string, so "" after a load means
                ' the column held empty text.
                _group = Nothing
            Else
                ' The getters read the current row, so the reader must already be positioned on a
                ' row by a successful Read before this is called.
                _group = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("instock", idx) Then
            If reader.IsDBNull(idx) Then
                _instock = 0
            Else
                _instock = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                ' GetInt32 returns a plain Integer that widens to Integer? on assignment, so a
                ' non-NULL 0 loads as 0, not as an empty value.
                _stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("bin", idx) Then
            If reader.IsDBNull(idx) Then
                _bin = Nothing
            Else
                _bin = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("bindescr", idx) Then
            If reader.IsDBNull(idx) Then
                _bindescr = Nothing
            Else
                _bindescr = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("crcode", idx) Then
            If reader.IsDBNull(idx) Then
                _crcode = Nothing
            Else
                _crcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("labels_to_print", idx) Then
            If reader.IsDBNull(idx) Then
                _labels_to_print = Nothing
            Else
                _labels_to_print = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("pr1_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr1_inc = 0
            Else
                _pr1_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr2_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr2_inc = 0
            Else
                _pr2_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr3_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr3_inc = 0
            Else
                _pr3_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr4_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr4_inc = 0
            Else
                _pr4_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr5_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr5_inc = 0
            Else
                _pr5_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr6_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr6_inc = 0
            Else
                _pr6_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr7_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr7_inc = 0
            Else
                _pr7_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr8_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr8_inc = 0
            Else
                _pr8_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr9_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr9_inc = 0
            Else
                _pr9_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("pr10_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _pr10_inc = 0
            Else
                _pr10_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("special_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _special_inc = 0
            Else
                _special_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("datebought", idx) Then
            If reader.IsDBNull(idx) Then
                _datebought = Nothing
            Else
                ' GetDateTime returns a non-nullable Date that widens to Date? on assignment, so
                ' only a NULL leaves the field empty.
                _datebought = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("barcode", idx) Then
            If reader.IsDBNull(idx) Then
                _barcode = Nothing
            Else
                _barcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("label_print_price", idx) Then
            If reader.IsDBNull(idx) Then
                _label_print_price = False
            Else
                _label_print_price = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("lastgrvno", idx) Then
            If reader.IsDBNull(idx) Then
                _lastgrvno = Nothing
            Else
                ' The query's receiving subquery groups by UNITNO and joins on the main unit's
                ' PRICENO, so this is the highest GRVNO received for that unit. It is NULL when no
                ' receiving line for that unit exists.
                _lastgrvno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_docno", idx) Then
            If reader.IsDBNull(idx) Then
                _supplier_docno = Nothing
            Else
                ' The query reads SUPPLIER_DOCNO from the receipt whose GRVNO equals lastgrvno, so
                ' it is NULL whenever lastgrvno is NULL.
                _supplier_docno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("purchase_unit_name", idx) Then
            If reader.IsDBNull(idx) Then
                _purchase_unit_name = Nothing
            Else
                _purchase_unit_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("purchase_unit_pr10_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _purchase_unit_pr10_inc = 0
            Else
                _purchase_unit_pr10_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("purchase_barcode", idx) Then
            If reader.IsDBNull(idx) Then
                _purchase_barcode = Nothing
            Else
                ' The query keeps the smallest BARCODE per stock item and buying unit. When
                ' several barcodes exist only that one arrives here, and with none the field is
                ' Nothing.
                _purchase_barcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("selling_unit_name", idx) Then
            If reader.IsDBNull(idx) Then
                _selling_unit_name = Nothing
            Else
                _selling_unit_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("selling_unit_pr10_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _selling_unit_pr10_inc = 0
            Else
                ' The query takes this column from the same STOCK_UNIT_PRICE row and column as
                ' pr10_inc, so a reader load gives both fields equal values.
                _selling_unit_pr10_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("selling_barcode", idx) Then
            If reader.IsDBNull(idx) Then
                _selling_barcode = Nothing
            Else
                ' The query selects STMASTER.BARCODE for both barcode and selling_barcode, so a
                ' reader load gives the two fields the same text.
                _selling_barcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("brand_name", idx) Then
            If reader.IsDBNull(idx) Then
                _brand_name = Nothing
            Else
                _brand_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("short_description", idx) Then
            If reader.IsDBNull(idx) Then
                _short_description = Nothing
            Else
                ' This field is filled from STMASTER.DESCRIPTION2 through the alias
                ' short_description, so its name does not match the source column.
                _short_description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("bestbefore_days", idx) Then
            If reader.IsDBNull(idx) Then
                _bestbefore_days = Nothing
            Else
                _bestbefore_days = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("bestbefore_fromtoday", idx) Then
            If reader.IsDBNull(idx) Then
                _bestbefore_fromtoday = Nothing
            Else
                ' The query computes CURRENT_DATE plus the day count at read time. With
                ' bestbefore_days 10, a row read on a given day holds that day plus 10, and the
                ' same row read a day later holds a date one day later.
                _bestbefore_fromtoday = reader.GetDateTime(idx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' IgnoreDataMember keeps the SQL text and the other double-underscore members out of
    ''' serialized data; only the DataMember fields are serialized.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The two INNER JOINs drop any active item whose MAIN_UNITNO or BUYING_UNITNO has no
            ' matching STOCK_UNIT_PRICE row, so such an item never appears in this list. Supplier,
            ' bin, group, purchase barcode and last receipt use outer joins instead, so a missing
            ' match leaves those columns NULL and the row stays.
            Return <sql><![CDATA[SELECT
  STGROUPS.DESCRIPTION AS "Group",
  STMASTER.STCODE,
  STMASTER.INSTOCK,
  STMASTER.STOCKNO,
  STMASTER.DESCRIPTION1,
  STMASTER.BIN,
  STBINLOCATIONS.DESCRIPTION AS BinDescr,
  CRMASTER.CRCODE,
  STMASTER.LABELS_TO_PRINT,
  STOCK_UNIT_PRICE.PR1_INC,
  STOCK_UNIT_PRICE.PR2_INC,
  STOCK_UNIT_PRICE.PR3_INC,
  STOCK_UNIT_PRICE.PR4_INC,
  STOCK_UNIT_PRICE.PR5_INC,
  STOCK_UNIT_PRICE.PR6_INC,
  STOCK_UNIT_PRICE.PR7_INC,
  STOCK_UNIT_PRICE.PR8_INC,
  STOCK_UNIT_PRICE.PR9_INC,
  STOCK_UNIT_PRICE.PR10_INC,
  STOCK_UNIT_PRICE.SPECIAL_INC,
  STMASTER.DATEBOUGHT,
  STMASTER.BARCODE,
  STMASTER.LABEL_PRINT_PRICE,
  lastgrv.lastgrvno,            
  ST_GOODS_RECEIVING.SUPPLIER_DOCNO,
  purchase_unit.UNIT_NAME as purchase_unit_name,
  purchase_unit.pr10_inc as purchase_unit_pr10_inc,
  purchase_unit_barcode.BARCODE as purchase_barcode,
  STOCK_UNIT_PRICE.unit_name as selling_unit_name,
  STOCK_UNIT_PRICE.pr10_inc as selling_unit_pr10_inc,
  STMASTER.BARCODE as selling_barcode,
  STMASTER.BRAND_NAME,
  STMASTER.DESCRIPTION2 as short_description,
  coalesce(STMASTER.BESTBEFORE_DAYS,0) as BESTBEFORE_DAYS,
  (CURRENT_DATE + coalesce(STMASTER.BESTBEFORE_DAYS,0)) as bestbefore_fromtoday  
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STMASTER.MAIN_UNITNO = STOCK_UNIT_PRICE.PRICENO
  INNER JOIN STOCK_UNIT_PRICE as purchase_unit ON STMASTER.BUYING_UNITNO = purchase_unit.PRICENO
  LEFT OUTER JOIN (select stockno,unitno,min(BARCODE) as barcode from ST_MULTIPLE_BARCODE group by stockno,unitno) as purchase_unit_barcode on purchase_unit_barcode.stockno = stmaster.stockno and purchase_unit_barcode.unitno = STMASTER.BUYING_UNITNO  
  LEFT OUTER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT OUTER JOIN STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO
  LEFT OUTER JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN (SELECT
        Max(ST_GOODS_RECEIVING_DETAIL.GRVNO) AS lastgrvno,
        ST_GOODS_RECEIVING_DETAIL.UNITNO
      FROM
        ST_GOODS_RECEIVING_DETAIL 
      INNER JOIN ST_GOODS_RECEIVING ON ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO
      GROUP BY
        ST_GOODS_RECEIVING_DETAIL.UNITNO) lastgrv ON lastgrv.UNITNO = STOCK_UNIT_PRICE.PRICENO
  LEFT OUTER JOIN ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.GRVNO=lastgrv.lastgrvno
WHERE
  STMASTER.ISACTIVE = 1]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' The grouped subqueries for the purchase barcode and the last receipt yield at most one row
    ''' per join key, so they never add rows. The inner joins on MAIN_UNITNO and BUYING_UNITNO apply
    ''' inside the wrapper too, so items lacking either price row are absent from the count as well.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' This wraps the full select unchanged, so it counts exactly the rows the select
            ' returns, including those the inner joins drop. Any edit to __SQL_Select_All must be
            ' copied here, or the count will stop matching the rows.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  STGROUPS.DESCRIPTION AS "Group",
  STMASTER.STCODE,
  STMASTER.INSTOCK,
  STMASTER.STOCKNO,
  STMASTER.DESCRIPTION1,
  STMASTER.BIN,
  STBINLOCATIONS.DESCRIPTION AS BinDescr,
  CRMASTER.CRCODE,
  STMASTER.LABELS_TO_PRINT,
  STOCK_UNIT_PRICE.PR1_INC,
  STOCK_UNIT_PRICE.PR2_INC,
  STOCK_UNIT_PRICE.PR3_INC,
  STOCK_UNIT_PRICE.PR4_INC,
  STOCK_UNIT_PRICE.PR5_INC,
  STOCK_UNIT_PRICE.PR6_INC,
  STOCK_UNIT_PRICE.PR7_INC,
  STOCK_UNIT_PRICE.PR8_INC,
  STOCK_UNIT_PRICE.PR9_INC,
  STOCK_UNIT_PRICE.PR10_INC,
  STOCK_UNIT_PRICE.SPECIAL_INC,
  STMASTER.DATEBOUGHT,
  STMASTER.BARCODE,
  STMASTER.LABEL_PRINT_PRICE,
  lastgrv.lastgrvno,            
  ST_GOODS_RECEIVING.SUPPLIER_DOCNO,
  purchase_unit.UNIT_NAME as purchase_unit_name,
  purchase_unit.pr10_inc as purchase_unit_pr10_inc,
  purchase_unit_barcode.BARCODE as purchase_barcode,
  STOCK_UNIT_PRICE.unit_name as selling_unit_name,
  STOCK_UNIT_PRICE.pr10_inc as selling_unit_pr10_inc,
  STMASTER.BARCODE as selling_barcode,
  STMASTER.BRAND_NAME,
  STMASTER.DESCRIPTION2 as short_description,
  coalesce(STMASTER.BESTBEFORE_DAYS,0) as BESTBEFORE_DAYS,
  (CURRENT_DATE + coalesce(STMASTER.BESTBEFORE_DAYS,0)) as bestbefore_fromtoday  
FROM
  STMASTER
  INNER JOIN STOCK_UNIT_PRICE ON STMASTER.MAIN_UNITNO = STOCK_UNIT_PRICE.PRICENO
  INNER JOIN STOCK_UNIT_PRICE as purchase_unit ON STMASTER.BUYING_UNITNO = purchase_unit.PRICENO
  LEFT OUTER JOIN (select stockno,unitno,min(BARCODE) as barcode from ST_MULTIPLE_BARCODE group by stockno,unitno) as purchase_unit_barcode on purchase_unit_barcode.stockno = stmaster.stockno and purchase_unit_barcode.unitno = STMASTER.BUYING_UNITNO  
  LEFT OUTER JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT OUTER JOIN STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO
  LEFT OUTER JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN (SELECT
        Max(ST_GOODS_RECEIVING_DETAIL.GRVNO) AS lastgrvno,
        ST_GOODS_RECEIVING_DETAIL.UNITNO
      FROM
        ST_GOODS_RECEIVING_DETAIL 
      INNER JOIN ST_GOODS_RECEIVING ON ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO
      GROUP BY
        ST_GOODS_RECEIVING_DETAIL.UNITNO) lastgrv ON lastgrv.UNITNO = STOCK_UNIT_PRICE.PRICENO
  LEFT OUTER JOIN ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.GRVNO=lastgrv.lastgrvno
WHERE
  STMASTER.ISACTIVE = 1)]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Declared here rather than overriding a base member, so it is reachable only through a
    ''' stock_label reference, not through the base type.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            ' A fixed literal, not computed from the query text here, so editing either SQL string
            ' leaves it unchanged.
            Return "674c651e5fb07392fd5fcf690a45fea795e539fd"
        End Get
    End Property

    ''' <summary>
    ''' Because this overrides the base member, code that holds the record as its base type also
    ''' gets Nothing here.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            ' Nothing, so this record names no table of its own.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' A VB override must keep the base property's read-write shape, so the setter has to exist
    ''' even though it stores nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            ' The getter always returns Nothing, and the empty setter discards any value assigned.
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' A check such as String.IsNullOrEmpty treats this value and the Nothing from __table alike,
    ''' while a check for Nothing alone does not.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' An empty string rather than Nothing, so callers get a string even though there is no
            ' key column.
            Return ""
        End Get
    End Property
End Class
End Namespace
